Public Class WordWorkTests

    <Fact>
    Sub GetWord_ReadsParagraphsAndTableOfTheOpenDocument()
        NewFolder()
        Environment.SetEnvironmentVariable("WORD_DOCUMENT", SampleDocx())
        Call New WordWork().GetWord()

        Assert.Equal(0, CndMode_Word)
        'the table's five text rows stay blank from its PstnNum on
        Assert.Equal({"特記仕様書", "1. 一般事項", "本工事は設計図書に基づき施工する。", "2. 材料", "", "", "", "", "", "3. 施工", "施工は監督員の指示による。", "以上"},
                     GetEachText.Select(Function(t) If(t, "")))
        Assert.Equal(1, TableCnt)
        Dim t0 As TABLE = stTable(0)
        Assert.Equal(4, t0.PstnNum)
        Assert.Equal({0.0, 100, 180, 250}, t0.Ptch) 'grid edges in points
        Assert.Equal({0, 1, 3, 4, 5}, t0.Hrate) 'Fc24 / スランプ18 makes row 2 two lines tall
        Assert.Equal(5, t0.RowNum)
        Assert.Equal(250.0, MaxPtch)

        Dim c As CELL = t0.stCell.Single(Function(x) x.Text(0) = "鉄筋 SD345")
        Assert.Equal({1, 4, 2, 4}, {c.stHome.StEdg.X, c.stHome.StEdg.Y, c.stHome.EnEdg.X, c.stHome.EnEdg.Y})
        c = t0.stCell.Single(Function(x) x.Text(0) = "コンクリート")
        Assert.Equal({1, 2, 1, 3}, {c.stHome.StEdg.X, c.stHome.StEdg.Y, c.stHome.EnEdg.X, c.stHome.EnEdg.Y})
        Assert.Equal(1, c.Algnmnt) 'centred
        Assert.Equal({"Fc24", "スランプ18"}, t0.stCell.Single(Function(x) x.Text(0) = "Fc24").Text)
        Assert.Equal(10, t0.stCell.Length)

        'a page of more than 80 lines keeps every line
        OpenInWord(P(Enumerable.Range(0, 100).Select(Function(n) "行" & n).ToArray()))
        Call New WordWork().GetWord()
        Assert.Equal(Enumerable.Range(0, 100).Select(Function(n) "行" & n), GetEachText)
    End Sub

End Class
