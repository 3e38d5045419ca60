' Stand-in for AutoCAD's automation interface (namespace AutoCAD), which cannot run here. Only the
' members TextWork calls. The drawing is a text file named by ACAD_DRAWING (default
' acad_drawing.txt in the current folder): AddLine appends "LINE <active linetype> x1 y1 x2 y2",
' AddText appends "TEXT x y height text". GetPoint returns the point "x,y" in ACAD_PICK_POINT, else
' asks for it in an InputBox.
Imports System.Runtime.InteropServices

Namespace Global.AutoCAD

    <ProgId("AutoCAD.Application")>
    Public Class AcadApplication
        Public Property Visible As Boolean
        Public ReadOnly Property ActiveDocument As New AcadDocument
    End Class

    Public Class AcadDocument
        Public ReadOnly Property Linetypes As New AcadLineTypes
        Public Property ActiveLinetype As AcadLineType = Linetypes.Item("CONTINUOUS")
        Public ReadOnly Property Utility As New AcadUtility
        Public ReadOnly Property ModelSpace As New AcadModelSpace(Me)
    End Class

    Public Class AcadLineType
        Public Property Name As String
    End Class

    Public Class AcadLineTypes
        Private ReadOnly Loaded As New Dictionary(Of String, AcadLineType)(StringComparer.OrdinalIgnoreCase) From {
            {"CONTINUOUS", New AcadLineType With {.Name = "CONTINUOUS"}}}

        Public Function Item(Index As Object) As AcadLineType
            If Not Loaded.ContainsKey(CStr(Index)) Then Err.Raise(5, , "Linetype " & CStr(Index) & " is not loaded")
            Return Loaded(CStr(Index))
        End Function

        Public Sub Load(Name As String, FileName As String)
            Loaded(Name) = New AcadLineType With {.Name = Name.ToUpperInvariant()}
        End Sub
    End Class

    Public Class AcadUtility
        Public Function GetPoint(Optional Point As Object = Nothing, Optional Prompt As String = "") As Object
            Dim s As String = Environment.GetEnvironmentVariable("ACAD_PICK_POINT")
            If String.IsNullOrEmpty(s) Then s = InputBox(Prompt, "AutoCAD", "0,0")
            Dim p() As String = s.Split(","c)
            Return New Double() {Val(p(0)), Val(p(1)), 0}
        End Function
    End Class

    Public Class AcadModelSpace
        Private ReadOnly Doc As AcadDocument

        Public Sub New(Doc As AcadDocument)
            Me.Doc = Doc
        End Sub

        Public Sub AddLine(StartPoint As Object, EndPoint As Object)
            Append("LINE " & Doc.ActiveLinetype.Name & " " & StartPoint(0) & " " & StartPoint(1) & " " & EndPoint(0) & " " & EndPoint(1))
        End Sub

        Public Sub AddText(TextString As String, InsertionPoint As Object, Height As Double)
            Append("TEXT " & InsertionPoint(0) & " " & InsertionPoint(1) & " " & Height & " " & TextString)
        End Sub

        Private Sub Append(s As String)
            Dim f As String = Environment.GetEnvironmentVariable("ACAD_DRAWING")
            If String.IsNullOrEmpty(f) Then f = "acad_drawing.txt"
            IO.File.AppendAllText(f, s & vbLf)
        End Sub
    End Class

End Namespace
