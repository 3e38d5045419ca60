Public Class TextWorkTests

    <Fact>
    Sub TextIn_ReadsScaleTextTypeAndLineWeightOfJwcadFile()
        NewFolder()
        Call New TextWork().TextIn()
        'lg1 picks hs part 1 (100); cn4 picks the fourth value of the four lines after hs
        Assert.Equal(1 / 100, dScale, 9)
        Assert.Equal({3.5, 3.5, 0.5}, {dhcw, dhch, dhcd})
        Assert.Equal(2, ihcc)
        Assert.Equal("1", BscWght)

        'cn0 means text type 10, the last part
        IO.File.WriteAllText(sFilePathJ, IO.File.ReadAllText(sFilePathJ).Replace("cn4", "cn0"))
        Call New TextWork().TextIn()
        Assert.Equal({10.0, 10.0, 1.0}, {dhcw, dhch, dhcd})
        Assert.Equal(5, ihcc)
    End Sub

    <Fact>
    Sub LayerSep_SplitsAfterTheKey()
        Dim tw As New TextWork
        Dim hs As String() = tw.LayerSep("hs 1 2 3 4 5 6 7 8 9 10 11 12 13 14 15 16", 2)
        Assert.Equal(16, hs.Length)
        Assert.Equal("1", hs(0))
        Assert.Equal("15", hs(14))
        Assert.Equal(" 16", hs(15)) 'the last part keeps its leading space
        Dim hcw As String() = tw.LayerSep2("hcw 1 2 3 4 5 6 7 8 9 10", 3)
        Assert.Equal({"1", "2", "3", "4", "5", "6", "7", "8", "9", " 10"}, hcw)
        'six-space separators: parts keep the separator's other spaces
        Dim hcc As String() = tw.LayerSep3("hcc      1      2      3      4      5      6      7      8      9      10", 3)
        Assert.Equal("     1", hcc(0))
        Assert.Equal({1, 2, 3, 4, 5, 6, 7, 8, 9, 10}, hcc.Select(Function(s) CInt(s)))
    End Sub

    <Fact>
    Sub JdgLineIncruding_TrueOnlyForASegmentLyingWithinTheOther()
        Assert.True(MyCal.JdgLineIncruding(10, -5, 30, -5, 0, -5, 40, -5))
        Assert.False(MyCal.JdgLineIncruding(30, -5, 50, -5, 0, -5, 40, -5))
        Assert.False(MyCal.JdgLineIncruding(0, -6, 40, -6, 0, -5, 40, -5))
        Assert.True(MyCal.JdgLineIncruding(7, -10, 7, -20, 7, 0, 7, -30))
    End Sub

    <Fact>
    Sub JwcadOutputWithoutLayout_DrawsSharedEdgesOnceAndTheFrameLines()
        NewFolder()
        OpenInWord(P("前文") & Tbl("上", "下") & P("後文"))
        PressOutput("btnJwOut", layout:=False, hojosen:=True, rows:=76, sheet:=1)

        Dim segs = Segments(IO.File.ReadAllLines(sFilePathJ))
        'table at slot 1: border top (20+14)mm - 5.25mm, rows 7mm, column 100pt * 0.35mm, 1/100
        Assert.Equal(1, CountSegment(segs, 1825, -3575, 5325, -3575)) 'upper bottom = lower top
        Assert.Equal(1, CountSegment(segs, 5325, -2875, 5325, -3575))
        Assert.Equal(1, CountSegment(segs, 5325, -3575, 5325, -4275))
        Assert.Equal(1, CountSegment(segs, 1825, -4275, 5325, -4275))
        '補助線 without layout: the column frame (x 18.25-818.25, y 20-559 mm)
        Assert.Equal(1, CountSegment(segs, 1825, -2000, 81825, -2000))
        Assert.Equal(1, CountSegment(segs, 81825, -2000, 81825, -55900))
        Assert.Equal(1, CountSegment(segs, 81825, -55900, 1825, -55900))
        Assert.Equal(1, CountSegment(segs, 1825, -55900, 1825, -2000))
        Assert.Equal(11, segs.Count)
    End Sub

End Class
