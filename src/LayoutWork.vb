''' <summary>
''' Lays out what GetWord read: fills MakeEachText parallel to GetEachText, MaxSheetNum, the
''' column heights and the guide lines (Hojosen*), in sheet mm with Y running down the sheet.
''' </summary>
Public Class LayoutWork

    Sub MakeLayout()
        Dim i As Integer
        Dim k As Integer '段の中の行（0から）
        Dim c As Integer '段（1から）
        Dim s As Integer 'シート（1から）
        Dim RowMax As Integer
        Dim Column() As Double

        If CollumnNum = 2 Then
            Column = Column2
        Else
            Column = Column4
        End If

        ' Sized to GetEachText, so entry i of both arrays is the same text.
        ReDim MakeEachText(UBound(GetEachText))
        k = 0
        c = 1
        s = 1
        For i = 0 To UBound(GetEachText)
            ' Without LayoutFlg, k keeps growing, so every entry goes down column 1 of sheet 1.
            If LayoutFlg = True Then
                '罫線枠では最後の段が表題欄の分だけ短い
                If ZuwakuType = 1 And c = CollumnNum Then
                    RowMax = YukouRightRowNum
                Else
                    RowMax = YukouAveRowNum
                End If
                '段がいっぱいなら次の段、最後の段なら次のシートへ
                If k >= RowMax Then
                    ' The check runs before placing, so with RowMax 3 entries 0 to 2 fill column 1
                    ' and entry 3 starts column 2 at k 0.
                    k = 0
                    c = c + 1
                    If c > CollumnNum Then
                        c = 1
                        s = s + 1
                    End If
                End If
            End If
            MakeEachText(i).Contains = GetEachText(i)
            MakeEachText(i).Axis.ptX = Column(c - 1)
            ' The first row sits one RowHeight below the top margin. For example, TopMargin 20,
            ' RowHeight 8 and k 0 give 28.
            MakeEachText(i).Axis.ptY = TopMargin + (k + 1) * RowHeight
            MakeEachText(i).SheetNum = s
            MakeEachText(i).ClmnCnt = c
            k = k + 1
        Next
        MaxSheetNum = s
        YukouAveRow = YukouAveRowNum * RowHeight
        YukouRightRow = YukouRightRowNum * RowHeight

        '表のシート（配置できなかった表は0のまま）
        For i = 0 To UBound(stTable)
            If stTable(i).PstnNum <> -1 Then
                ' PstnNum must be a valid MakeEachText index here.
                stTable(i).SheetNum = MakeEachText(stTable(i).PstnNum).SheetNum
            End If
        Next

        '補助線：段の枠
        Dim x0 As Double = Column(0) - StrWidth / 2
        ' The frame is CollumnNum column spacings wide, starting half a character left of column
        ' 1. With Column4 that gives 4 × 200 = 800 mm.
        Dim x1 As Double = x0 + CollumnNum * (Column(1) - Column(0))
        Dim y0 As Double = TopMargin
        ' The frame bottom is one row below the full column height.
        Dim y1 As Double = TopMargin + YukouAveRow + RowHeight
        ReDim HojosenFll(3)
        HojosenFll(0) = MakeLine(x0, y0, x1, y0)
        HojosenFll(1) = MakeLine(x1, y0, x1, y1)
        HojosenFll(2) = MakeLine(x1, y1, x0, y1)
        HojosenFll(3) = MakeLine(x0, y1, x0, y0)
        '段の区切り
        ReDim HojosenVrt(CollumnNum - 2)
        For i = 1 To CollumnNum - 1
            HojosenVrt(i - 1) = MakeLine(Column(i) - StrWidth / 2, y0, Column(i) - StrWidth / 2, y1)
        Next
        '罫線枠：表題欄の上で最後の段を閉じる線
        If ZuwakuType = 1 Then
            ReDim HojosenPrt(0)
            ' Runs at the height of the shorter last column, from that column's left edge to the
            ' frame's right edge.
            HojosenPrt(0) = MakeLine(Column(CollumnNum - 1) - StrWidth / 2, TopMargin + YukouRightRow + RowHeight, x1, TopMargin + YukouRightRow + RowHeight)
        Else
            ' ReDim to -1 leaves an empty array, so loops up to its UBound do nothing.
            ReDim HojosenPrt(-1)
        End If
    End Sub

    Private Function MakeLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As LINE
        ' The line is returned through the function's own name.
        MakeLine.StPoint.ptX = x1
        MakeLine.StPoint.ptY = y1
        MakeLine.EnPoint.ptX = x2
        MakeLine.EnPoint.ptY = y2
    End Function

End Class
