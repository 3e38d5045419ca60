Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

'Hairetsu, the current folder and the environment are shared by the whole program.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestSupport

    'A new current folder holding a copy of the Jw_cad sample, as the external transform leaves it.
    Function NewFolder() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "JWC_TEMP.TXT"), IO.Path.Combine(folder, "JWC_TEMP.TXT"))
        Environment.CurrentDirectory = folder
        sFilePathJ = IO.Path.Combine(folder, "JWC_TEMP.TXT")
        Return folder
    End Function

    Function SampleDocx() As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.docx")
    End Function

    Function P(ParamArray texts() As String) As String
        Return String.Concat(texts.Select(Function(t) "<w:p><w:r><w:t>" & t & "</w:t></w:r></w:p>"))
    End Function

    'A one-column table, a row per text, its width from the grid (100 pt).
    Function Tbl(ParamArray rows() As String) As String
        Return "<w:tbl><w:tblGrid><w:gridCol w:w=""2000""/></w:tblGrid>" &
            String.Concat(rows.Select(Function(r) "<w:tr><w:tc>" & P(r) & "</w:tc></w:tr>")) & "</w:tbl>"
    End Function

    'Writes the body into a .docx in the current folder and opens it in the Word stand-in.
    Sub OpenInWord(body As String)
        Dim path As String = IO.Path.Combine(Environment.CurrentDirectory, "doc.docx")
        Using d = WordprocessingDocument.Create(path, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            d.AddMainDocumentPart().Document = New Document("<w:document xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main""><w:body>" & body & "</w:body></w:document>")
        End Using
        Environment.SetEnvironmentVariable("WORD_DOCUMENT", path)
    End Sub

    'Sets the main window's settings and presses one of its output buttons.
    Sub PressOutput(button As String, layout As Boolean, hojosen As Boolean, rows As Integer, sheet As Integer)
        Using f As New Form1
            f.Show()
            CObj(f.Controls("chkLayout")).Checked = layout
            CObj(f.Controls("chkHojosen")).Checked = hojosen
            CObj(f.Controls("nudRows")).Value = rows
            CObj(f.Controls("nudSheet")).Value = sheet
            DirectCast(f.Controls(button), Windows.Forms.Button).PerformClick()
        End Using
    End Sub

    'The "x1 y1 x2 y2" lines of a file section, as numbers.
    Function Segments(lines As IEnumerable(Of String)) As List(Of Double())
        Return lines.Select(Function(l) l.Split(" "c)).
            Where(Function(s) s.Length = 4 AndAlso s.All(Function(v) IsNumeric(v))).
            Select(Function(s) s.Select(Function(v) CDbl(v)).ToArray()).ToList()
    End Function

    Function CountSegment(segs As List(Of Double()), ParamArray seg() As Double) As Integer
        Return segs.Where(Function(s) Enumerable.Range(0, 4).All(Function(n) Math.Abs(s(n) - seg(n)) < 0.01)).Count()
    End Function

End Module
