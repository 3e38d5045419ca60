' Stand-in: GetObject with no path attaches to a running Word or AutoCAD through COM, which does
' not exist here. This hands the call on to GetObject("", class), which creates the program's own
' stand-in class whose ProgId fits (stubs/Word.vb, stubs/AutoCAD.vb).
Namespace Global.WindowsAppJwwWordLayout

    Public Module HostObject

        Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
            Return Interaction.GetObject("", [Class])
        End Function

    End Module

End Namespace
