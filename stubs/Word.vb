' Stand-in for Word's automation interface (Microsoft.Office.Interop.Word), which cannot run here.
' Only the members WordWork.GetWord calls. The document open in the "running Word" is the .docx
' named by WORD_DOCUMENT, read with DocumentFormat.OpenXml; without that file the constructor
' throws, as attaching does when no Word runs. Lines are not wrapped: the one page holds one text
' rectangle with a line per paragraph and a line per table row.
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Global.Microsoft.Office.Interop.Word

    Public Enum WdRectangleType
        wdTextRectangle = 0
    End Enum

    Public Enum WdCellVerticalAlignment
        wdCellAlignVerticalTop = 0
        wdCellAlignVerticalCenter = 1
        wdCellAlignVerticalBottom = 3
    End Enum

    <ProgId("Word.Application")>
    Public Class Application
        ''' <summary>
        ''' Setting Visible here only stores the value, unlike Word, where it shows or hides the
        ''' application window.
        ''' </summary>
        Public Property Visible As Boolean
        Public ReadOnly Property ActiveDocument As New Document
        Public ReadOnly Property ActiveWindow As New Window

        Public Sub New()
            Dim path As String = Environment.GetEnvironmentVariable("WORD_DOCUMENT")
            If Not IO.File.Exists(path) Then Throw New COMException("No Word document is open (WORD_DOCUMENT).")
            Dim frame As New Rectangle
            Using docx = WordprocessingDocument.Open(path, False)
                For Each el In docx.MainDocumentPart.Document.Body.ChildElements
                    If TypeOf el Is W.Paragraph Then
                        frame.Lines.Add(New Line With {.Range = New Range With {.Text = el.InnerText & vbCr}})
                    ElseIf TypeOf el Is W.Table Then
                        Dim t As New Table(el)
                        ActiveDocument.Tables.Add(t)
                        For Each row In t.Cells
                            frame.Lines.Add(New Line With {.Range = New Range With {.Text = String.Concat(row.Select(Function(c) c.Range.Text)) & vbCr & Chr(7)}})
                        Next
                    End If
                Next
            End Using
            Dim pg As New Page
            pg.Rectangles.Add(frame)
            ActiveWindow.ActivePane.Pages.Add(pg)
        End Sub

        ''' <summary>
        ''' Activate does nothing in this stub, unlike Word, which brings its window to the front
        ''' and gives it focus.
        ''' </summary>
        Public Sub Activate()
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Property Tables As New List(Of Table)
    End Class

    Public Class Window
        Public ReadOnly Property ActivePane As New Pane
    End Class

    Public Class Pane
        Public ReadOnly Property Pages As New List(Of Page)
    End Class

    Public Class Page
        Public ReadOnly Property Rectangles As New List(Of Rectangle)
    End Class

    Public Class Rectangle
        Public Property RectangleType As WdRectangleType = WdRectangleType.wdTextRectangle
        Public ReadOnly Property Lines As New List(Of Line)
    End Class

    Public Class Line
        Public Property Range As Range
    End Class

    Public Class Range
        Public Property Text As String
    End Class

    Public Class Rows
        Public Property Count As Integer
    End Class

    Public Class Columns
        Public Property Count As Integer
    End Class

    Public Class Cell
        Public Property Width As Single
        Public Property Range As Range
        Public Property VerticalAlignment As WdCellVerticalAlignment
        Friend Continued As Boolean '縦結合の続き
    End Class

    Public Class Table
        Public ReadOnly Property Rows As New Rows
        Public ReadOnly Property Columns As New Columns
        Friend ReadOnly Cells As New List(Of List(Of Cell))

        Friend Sub New(tbl As W.Table)
            Dim grid = tbl.GetFirstChild(Of W.TableGrid)().Elements(Of W.GridColumn)().Select(Function(g) CSng(g.Width.Value) / 20).ToList()
            Columns.Count = grid.Count
            For Each tr In tbl.Elements(Of W.TableRow)()
                Dim row As New List(Of Cell)
                Dim col As Integer = 0
                For Each tc In tr.Elements(Of W.TableCell)()
                    Dim pr = tc.TableCellProperties
                    Dim span As Integer = If(pr?.GridSpan?.Val?.Value, 1)
                    Dim c As New Cell
                    If pr?.TableCellWidth?.Type?.InnerText = "dxa" Then
                        c.Width = CSng(pr.TableCellWidth.Width.Value) / 20
                    Else
                        c.Width = grid.Skip(col).Take(span).Sum()
                    End If
                    c.Range = New Range With {.Text = String.Join(vbCr, tc.Elements(Of W.Paragraph)().Select(Function(p) p.InnerText)) & vbCr & Chr(7)}
                    Select Case pr?.TableCellVerticalAlignment?.Val?.InnerText
                        Case "center" : c.VerticalAlignment = WdCellVerticalAlignment.wdCellAlignVerticalCenter
                        Case "bottom" : c.VerticalAlignment = WdCellVerticalAlignment.wdCellAlignVerticalBottom
                    End Select
                    c.Continued = pr?.VerticalMerge IsNot Nothing AndAlso pr.VerticalMerge.Val?.InnerText <> "restart"
                    row.Add(c)
                    col += span
                Next
                Cells.Add(row)
            Next
            Rows.Count = Cells.Count
        End Sub

        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Dim r As List(Of Cell) = Cells(Row - 1)
            If Column > r.Count OrElse r(Column - 1).Continued Then Throw New COMException("The requested member of the collection does not exist.")
            Return r(Column - 1)
        End Function
    End Class

End Namespace
