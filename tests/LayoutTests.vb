Public Class LayoutTests

    Private Shared Sub Settings(layout As Boolean, columns As Integer, rows As Integer, zuwaku As Integer, rightRows As Integer)
        LayoutFlg = layout
        CollumnNum = columns
        YukouAveRowNum = rows
        YukouRightRowNum = rightRows
        ZuwakuType = zuwaku
        RowHeight = 7
        StrWidth = 3.5
    End Sub

    <Fact>
    Sub MakeLayout_FillsColumnsThenSheets()
        NewFolder()
        OpenInWord(P("a1", "a2", "b1", "b2", "c1", "c2", "d1", "e1", "e2", "f1"))
        Call New WordWork().GetWord()

        '4 columns of 2 rows, the last column of the ruled frame 1 row
        Settings(True, 4, 2, 1, 1)
        Call New LayoutWork().MakeLayout()
        Dim at = Function(i As Integer) {MakeEachText(i).SheetNum, MakeEachText(i).ClmnCnt, MakeEachText(i).Axis.ptX, MakeEachText(i).Axis.ptY}
        Assert.Equal({1, 1, 20, 27}, at(0))
        Assert.Equal({1, 1, 20, 34}, at(1))
        Assert.Equal({1, 2, 220, 27}, at(2)) 'next column from row 0
        Assert.Equal({1, 3, 420, 34}, at(5))
        Assert.Equal({1, 4, 620, 27}, at(6)) 'the last column holds 1 row
        Assert.Equal({2, 1, 20, 27}, at(7)) 'then the next sheet
        Assert.Equal({2, 2, 220, 27}, at(9))
        Assert.Equal(2, MaxSheetNum)
        Assert.Equal("a1", MakeEachText(0).Contains)
        Assert.Equal(1, HojosenPrt.Length)

        '標準 frame: every column holds 2 rows
        Settings(True, 4, 2, 0, 1)
        Call New LayoutWork().MakeLayout()
        Assert.Equal({1, 4, 620, 34}, at(7))
        Assert.Equal({2, 1, 20, 27}, at(8))
        Assert.Empty(HojosenPrt)

        'without layout: one column on sheet 1
        Settings(False, 4, 2, 0, 1)
        Call New LayoutWork().MakeLayout()
        Assert.Equal({1, 1, 20, 20 + 10 * 7}, at(9))
        Assert.Equal(1, MaxSheetNum)
    End Sub

    <Fact>
    Sub MakeLayout_LeavesAnUnplacedTableOnSheetZero()
        NewFolder()
        'two tables in a row share one text entry, so only the first is placed (by its first 20
        'characters)
        OpenInWord(P("前文") & Tbl("一行目のセルの文章です。", "二行目のセルの文章です。") & Tbl("三", "四") & P("後文"))
        Call New WordWork().GetWord()
        Settings(True, 2, 76, 0, 60)
        Call New LayoutWork().MakeLayout()
        Assert.Equal({1, -1}, stTable.Select(Function(t) t.PstnNum))
        Assert.Equal({1, 0}, stTable.Select(Function(t) t.SheetNum))
    End Sub

    <Fact>
    Sub JwcadOutput_WritesTheChosenSheetAndAllSheets()
        Dim folder As String = NewFolder()
        Environment.SetEnvironmentVariable("WORD_DOCUMENT", SampleDocx())
        '2 columns of 5 rows: the table (slots 4-8) crosses from column 1 into column 2, and the
        'last two paragraphs go to sheet 2
        PressOutput("btnJwOut", layout:=True, hojosen:=False, rows:=5, sheet:=2)

        Dim jw As String() = IO.File.ReadAllLines(IO.Path.Combine(folder, "JWC_TEMP.TXT"))
        Assert.Equal("hs 1 100 50 1 1 1 1 1 1 1 1 1 1 1 1 1", jw(0).TrimStart(ChrW(&HFEFF)))
        Assert.Equal("lc1", jw(7))
        Assert.Equal("cn0 3.5 3.5 0.5 2", jw(8))
        Assert.Equal({"ch 2000 -2700 1 0 ""施工は監督員の指示による。", "ch 2000 -3400 1 0 ""以上"},
                     jw.Where(Function(l) l.StartsWith("ch")))

        Dim all As String() = IO.File.ReadAllLines(IO.Path.Combine(folder, "JWC_TEMP_ALL.TXT"))
        Dim s2 As Integer = Array.IndexOf(all, "###2")
        Assert.Equal("###1", all(0).TrimStart(ChrW(&HFEFF)))
        Assert.Equal({"ch 2000 -2700 1 0 ""施工は監督員の指示による。", "ch 2000 -3400 1 0 ""以上", "lt1", "lc1"}, all.Skip(s2 + 1))
        Dim sheet1 As String() = all.Take(s2).ToArray()
        Assert.Contains("ch 2000 -2700 1 0 ""特記仕様書", sheet1)
        Assert.Contains("ch 2000 -5500 1 0 ""材料", sheet1) 'row 1 stays at the bottom of column 1
        'row 2 (Fc24) moves to the top of column 2: x + 400mm, y up 5 rows
        Dim fc24 As String() = sheet1.Single(Function(l) l.EndsWith("""Fc24")).Split(" "c)
        Assert.Equal(2000 + 100 * 0.7 / 0.01 + 40000, CDbl(fc24(1)), 1)
        Assert.Equal(-2700, CDbl(fc24(2)), 6)
        'and its top border is drawn at the bottom of column 1 and again at the top of column 2
        Dim segs = Segments(sheet1)
        Assert.Equal(1, CountSegment(segs, 8825, -5675, 14425, -5675))
        Assert.Equal(1, CountSegment(segs, 48825, -2175, 54425, -2175))
    End Sub

    <Fact>
    Sub AcadOutput_DrawsTextTableAndHiddenGuideLinesAtThePickedPoint()
        Dim folder As String = NewFolder()
        Environment.SetEnvironmentVariable("WORD_DOCUMENT", SampleDocx())
        Environment.SetEnvironmentVariable("ACAD_PICK_POINT", "100,200")
        Environment.SetEnvironmentVariable("ACAD_DRAWING", IO.Path.Combine(folder, "drawing.txt"))
        PressOutput("btnAcadOut", layout:=True, hojosen:=True, rows:=76, sheet:=1)

        Dim dwg As String() = IO.File.ReadAllLines(IO.Path.Combine(folder, "drawing.txt"))
        '1/100: (20, 27) mm gives (2000, -2700), text 3.5 mm gives 350
        Assert.Contains("TEXT 2100 -2500 350 特記仕様書", dwg)
        Assert.Contains("TEXT 2100 -8800 350 3. 施工", dwg)
        Assert.Contains("LINE CONTINUOUS 1925 -4775 1925 -5475", dwg) 'the table's first left edge
        Dim hidden = dwg.Where(Function(l) l.StartsWith("LINE HIDDEN")).ToArray()
        Assert.Equal({"LINE HIDDEN 1925 -1800 81925 -1800", "LINE HIDDEN 81925 -1800 81925 -55700",
                      "LINE HIDDEN 81925 -55700 1925 -55700", "LINE HIDDEN 1925 -55700 1925 -1800",
                      "LINE HIDDEN 41925 -1800 41925 -55700"}, hidden)
        Assert.True(dwg.Last().StartsWith("LINE HIDDEN")) 'the guide lines come last
        Assert.Equal(18, dwg.Count(Function(l) l.StartsWith("TEXT")))
    End Sub

End Class
