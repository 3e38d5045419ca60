' Turns one cell of a text-laid-out table into drawing commands: the cell's top border, its left
' border and each of its text lines. Each item is appended as a string to sArrayJ or to one sheet
' row of sArrayAll. Each coordinate is built from a MakeEachText axis point, the table's
' cumulative Ptch column positions and Hrate row positions, and then divided by dScale, with Y
' negated. RtrnPtch picks the layout: positive values move anything past the JoEach threshold by
' RtrnPtch in X and JoEdgPrpY in Y; -1 keeps only what is not past it; -2 keeps only what is past
' it, moved in Y only; any other value writes everything to sArrayJ unchanged. The method only
' appends, so the caller controls the order of cells and the growth of the shared arrays.
Partial Public Class TextWork
    ''' <summary>
    ''' num selects the MakeEachText entry that gives the axis origin, i and j select the table and
    ''' its cell, and kk selects the output: -1 means sArrayJ, and a positive kk means row kk-1 of
    ''' sArrayAll.
    ''' </summary>
    Public Sub TableDraw1(num As Double, i As Integer, j As Integer, RtrnPtch As Double, kk As Integer)
        ' LastBack holds the index of the empty trailing slot that each append fills before the
        ' array grows by one.
        Dim LastBack As Integer
        Dim LastBack1 As Integer
        Dim j2 As Integer
        Dim n As Integer
        Dim ii1 As Integer
        Dim rimit As Integer
        ' bpYDfrnc is the length of a vertical border that lies beyond the threshold, less a
        ' quarter row; the positive branch uses it to size the continued segment.
        Dim bpYDfrnc As Double

        'まず座標軸基準点取得
        Dim basptX As Double
        Dim basptY As Double
        Dim basptX1 As Double
        Dim basptY1 As Double
        ' Border base point: axis X moved left by half a character width, and axis Y negated and
        ' then raised by StrHeight plus (RowHeight - StrHeight)/sExtndPrp, all in dScale units.
        basptX = MakeEachText(num).Axis.ptX / dScale - StrWidth / 2 / dScale
        basptY = MakeEachText(num).Axis.ptY / dScale * -1 + ((RowHeight - StrHeight) / sExtndPrp + StrHeight) / dScale
        ' The un-offset axis point is kept separately because text lines are placed from it, not
        ' from the border base.
        basptX1 = MakeEachText(num).Axis.ptX / dScale
        basptY1 = MakeEachText(num).Axis.ptY / dScale * -1

        'つぎに上に越えてたら次のシートの判定値を()
        '上越えのシート位置補正値を決定
        Dim JoEach As Single
        Dim JoEdgPrpY As Single
        ' JoEach is the Y threshold that marks where content moves to the next sheet position, and
        ' JoEdgPrpY is the Y shift applied to moved content; both stay 0 when no branch below sets
        ' them.
        If RtrnPtch = -1 Or RtrnPtch = -2 Then 'それぞれ印刷パターンが異なる
            ' For -1 and -2 the figures come from the Ave or Right rows depending on ZuwakuType;
            ' any other ZuwakuType leaves both values at 0.
            If ZuwakuType = 0 Then
                JoEach = (YukouAveRow + TopMargin + RowHeight * 0.75) / dScale * -1
                JoEdgPrpY = YukouAveRowNum * RowHeight / dScale
            ElseIf ZuwakuType = 1 Then
                JoEach = (YukouRightRow + TopMargin + RowHeight * 0.75) / dScale * -1
                JoEdgPrpY = YukouRightRowNum * RowHeight / dScale
            End If
        ElseIf RtrnPtch > 0 Then
            ' Positive RtrnPtch always uses the Ave row figures, whatever ZuwakuType is.
            JoEach = (YukouAveRow + TopMargin + RowHeight * 0.75) / dScale * -1
            JoEdgPrpY = YukouAveRowNum * RowHeight / dScale
        End If

        '座標確定
        Dim stBaseX As Double
        Dim stBaseY As Double
        Dim enBaseX As Double
        Dim enBaseY As Double
        Dim stBaseX1 As Double
        Dim stBaseY1 As Double
        Dim enBaseX1 As Double
        Dim enBaseY1 As Double
        ' Start edges read the entry at index StEdg-1 and end edges read the entry at EnEdg, so a
        ' cell spanning columns 2 to 3 reads Ptch(1) for its left X and Ptch(3) for its right X.
        stBaseX = basptX + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
        stBaseY = basptY + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
        enBaseX = basptX + stTable(i).Ptch(stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / dScale
        ' The horizontal line is the cell's top border, so both of its ends share the start Y.
        enBaseY = stBaseY
        ' enBaseY1 is the cell's bottom Y; it is used only to test whether the cell reaches past
        ' JoEach while its top does not.
        enBaseY1 = basptY + stTable(i).Hrate(stTable(i).stCell(j).stHome.EnEdg.Y) * RowHeight / dScale * -1
        '線グループ出力用PointX
        LineX(j).StPoint.ptX = stBaseX
        LineX(j).StPoint.ptY = stBaseY
        LineX(j).EnPoint.ptX = enBaseX
        LineX(j).EnPoint.ptY = enBaseY
        '上のhouseを引き上げる
        '上の()に戻ったことによる補正
        If RtrnPtch > 0 Then
            ' The top edge is already past JoEach, so the whole border is moved by RtrnPtch in X
            ' and JoEdgPrpY in Y before it is written.
            If stBaseY < JoEach Then
                stBaseX = stBaseX + RtrnPtch
                stBaseY = stBaseY + JoEdgPrpY 'This is for () return
                enBaseX = enBaseX + RtrnPtch
                enBaseY = stBaseY
                ' Each append writes into the current last slot and then grows the array by one,
                ' so the array always ends with one empty entry.
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    ' Rows of sArrayAll share a column count, so the free column is the last one;
                    ' kk is 1-based here.
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ' ReDim Preserve may change only the last dimension, so every sheet row gains
                    ' a column whenever any row is appended to.
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
            ElseIf enBaseY1 < JoEach Then   'House右側
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
                ' The moved copy marks the cell on the next sheet position.
                stBaseX = stBaseX + RtrnPtch
                stBaseY = stBaseY + JoEdgPrpY  'This is for () return
                enBaseX = enBaseX + RtrnPtch
                enBaseY = stBaseY
                ' The empty branch writes nothing when the moved Y is above -TopMargin/dScale; the
                ' copy is written only when it falls at or below that margin.
                If stBaseY > TopMargin / dScale * -1 Then 'TopMarginより小さいならば、栞を書き入れない。(Pitchだけ変更)
                Else
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            Else  '中途の場合
                ' The cell lies wholly before the threshold and is written unchanged.
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
            End If
        ElseIf RtrnPtch = -1 Then
            ' With -1, a border whose top is past JoEach is dropped, and any other border is
            ' written as computed.
            If Not (stBaseY < JoEach) Then
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
            End If
        ElseIf RtrnPtch = -2 Then
            ' For -2 the base is rebuilt from the X axis of MakeEachText(0) and with a divisor of
            ' 2 instead of sExtndPrp; the new basptX and basptY stay in effect for the vertical
            ' border below.
            basptX = MakeEachText(0).Axis.ptX / dScale - StrWidth / 2 / dScale
            basptY = MakeEachText(num).Axis.ptY / dScale * -1 + ((RowHeight - StrHeight) / 2 + StrHeight) / dScale
            stBaseX = basptX + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
            stBaseY = basptY + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
            enBaseX = basptX + stTable(i).Ptch(stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / dScale
            enBaseY = stBaseY
            ' With -2, moved content keeps its X and only its Y is shifted.
            If stBaseY < JoEach Then
                stBaseY = stBaseY + JoEdgPrpY   'This is for () return
                enBaseY = stBaseY
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
            ElseIf enBaseY1 < JoEach Then   'House右側
                stBaseY = stBaseY + JoEdgPrpY  'This is for () return
                enBaseY = stBaseY
                ' As in the positive branch, the moved border is written only when its Y is at or
                ' below -TopMargin/dScale.
                If stBaseY > TopMargin / dScale * -1 Then 'TopMarginより小さいならば、栞を書き入れない。(Pitchだけ変更)
                Else
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            End If
        Else
            ' Any RtrnPtch other than positive, -1 or -2 writes to sArrayJ whatever kk is.
            LastBack = UBound(sArrayJ)
            sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
            ReDim Preserve sArrayJ(LastBack + 1)
        End If

        '縦方向も同じ処理で座標登録
        stBaseX = basptX + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
        stBaseY = basptY + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
        enBaseX = stBaseX
        enBaseY = basptY + stTable(i).Hrate(stTable(i).stCell(j).stHome.EnEdg.Y) * RowHeight / dScale * -1
        '線グループ出力用PointY
        LineY(j).StPoint.ptX = stBaseX
        LineY(j).StPoint.ptY = stBaseY
        LineY(j).EnPoint.ptX = enBaseX
        LineY(j).EnPoint.ptY = enBaseY
        '上のhouseを引き上げる
        If RtrnPtch > 0 Then
            ' A left border that starts past JoEach is moved whole, with both of its ends shifted
            ' by the same amounts.
            If stBaseY < JoEach Then
                stBaseX = stBaseX + RtrnPtch
                stBaseY = stBaseY + JoEdgPrpY 'This is for () return
                enBaseX = stBaseX
                enBaseY = enBaseY + JoEdgPrpY 'This is for () return
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
            ElseIf enBaseY < JoEach Then 'JoEachでシートの書き始め部分を作成(ZuwakuOutputDefault ()で書式登録ではだめという意味)
                ' Example with dScale 1 and RowHeight 10: JoEach -100 and enBaseY -130 give
                ' bpYDfrnc = 130 - 102.5 = 27.5.
                bpYDfrnc = (enBaseY * -1 - (JoEach - RowHeight * 0.25 / dScale) * -1)
                enBaseX1 = stBaseX
                ' The part left in place stops sUpBmExtndPrp rows past JoEach instead of at the
                ' cell bottom.
                enBaseY1 = JoEach + RowHeight * sUpBmExtndPrp / dScale
                If kk = -1 Then
                    LastBack1 = UBound(sArrayJ)
                    sArrayJ(LastBack1) = "" & stBaseX & " " & stBaseY & " " & enBaseX1 & " " & enBaseY1
                    ReDim Preserve sArrayJ(LastBack1 + 1)
                Else
                    LastBack1 = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack1) = "" & stBaseX & " " & stBaseY & " " & enBaseX1 & " " & enBaseY1
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack1 + 1)
                End If
                '以上`そう`のための座標
                stBaseX1 = stBaseX + RtrnPtch
                stBaseY1 = enBaseY + JoEdgPrpY  'This is for () return
                stBaseX = stBaseX1
                stBaseY = stBaseY1 + bpYDfrnc + ((RowHeight - StrHeight) / sExtndPrp + StrHeight) / dScale
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & stBaseX1 & " " & stBaseY1
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & stBaseX1 & " " & stBaseY1
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
                '前端部書式なし枠線BaseLine生成
                stBaseY1 = stBaseY
                stBaseY = stBaseY1 + RowHeight * sUpBmExtndPrp / dScale
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & stBaseX1 & " " & stBaseY1
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & stBaseX1 & " " & stBaseY1
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
            Else
                ' The left border lies wholly before the threshold and is written unchanged.
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
            End If
        ElseIf RtrnPtch = -1 Then
            ' With -1, only borders whose top is not past JoEach are kept; if such a border
            ' reaches past JoEach, it is cut at the same clip point used by the positive branch.
            If Not (stBaseY < JoEach) Then
                If enBaseY < JoEach Then
                    bpYDfrnc = (enBaseY * -1 - JoEach * -1)
                    enBaseX1 = stBaseX
                    enBaseY1 = JoEach + RowHeight * sUpBmExtndPrp / dScale
                    If kk = -1 Then
                        LastBack1 = UBound(sArrayJ)
                        sArrayJ(LastBack1) = "" & stBaseX & " " & stBaseY & " " & enBaseX1 & " " & enBaseY1
                        ReDim Preserve sArrayJ(LastBack1 + 1)
                    Else
                        LastBack1 = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack1) = "" & stBaseX & " " & stBaseY & " " & enBaseX1 & " " & enBaseY1
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack1 + 1)
                    End If
                Else
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            End If
        ElseIf RtrnPtch = -2 Then
            ' The same -2 base point as for the top border is rebuilt here.
            basptX = MakeEachText(0).Axis.ptX / dScale - StrWidth / 2 / dScale
            basptY = MakeEachText(num).Axis.ptY / dScale * -1 + ((RowHeight - StrHeight) / 2 + StrHeight) / dScale
            stBaseX = basptX + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
            stBaseY = basptY + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
            enBaseX = stBaseX
            enBaseY = basptY + stTable(i).Hrate(stTable(i).stCell(j).stHome.EnEdg.Y) * RowHeight / dScale * -1
            ' A border wholly past the threshold keeps its X and is shifted only in Y.
            If stBaseY < JoEach Then
                stBaseY = stBaseY + JoEdgPrpY   'This is for () return
                enBaseX = stBaseX
                enBaseY = enBaseY + JoEdgPrpY   'This is for () return
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
            ElseIf enBaseY < JoEach Then 'JoEachでシートの書き始め部分を作成(ZuwakuOutputDefault ()で書式登録ではだめという意味)
                ' For a border that crosses the threshold, -2 writes only the moved continuation
                ' and its lead-in, with no X shift; the part before the threshold is not written.
                bpYDfrnc = (enBaseY * -1 - (JoEach - RowHeight * 0.25 / dScale) * -1)
                '以上`そう`のための座標
                stBaseX1 = stBaseX
                stBaseY1 = enBaseY + JoEdgPrpY   'This is for () return
                stBaseX = stBaseX1
                stBaseY = stBaseY1 + bpYDfrnc + ((RowHeight - StrHeight) / sExtndPrp + StrHeight) / dScale
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & stBaseX1 & " " & stBaseY1
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & stBaseX1 & " " & stBaseY1
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
                '前端部書式なし枠線BaseLine生成
                stBaseY1 = stBaseY
                stBaseY = stBaseY1 + RowHeight * sUpBmExtndPrp / dScale
                If kk = -1 Then
                    LastBack = UBound(sArrayJ)
                    sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & stBaseX1 & " " & stBaseY1
                    ReDim Preserve sArrayJ(LastBack + 1)
                Else
                    LastBack = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, LastBack) = "" & stBaseX & " " & stBaseY & " " & stBaseX1 & " " & stBaseY1
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                End If
            End If
        Else
            ' The default mode writes the unclipped left border to sArrayJ.
            LastBack = UBound(sArrayJ)
            sArrayJ(LastBack) = "" & stBaseX & " " & stBaseY & " " & enBaseX & " " & enBaseY
            ReDim Preserve sArrayJ(LastBack + 1)
        End If

        'つぎに中身の変換
        Dim moji3 As POINT
        Dim AbroadDir As Single
        Dim hg1 As Integer
        Dim moji4 As String
        '1つめのセルの中の複数行の文章を処理（複数行）
        If stTable(i).stCell(j).Algnmnt = 1 Then      '文字：あり-鉛直方向配置'
            ' hg1 is the cell height in rows and n is its line count; for example, 4 rows holding
            ' 1 line give AbroadDir = 1.5, which centres the text.
            hg1 = stTable(i).Hrate(stTable(i).stCell(j).stHome.EnEdg.Y) - stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1)
            n = UBound(stTable(i).stCell(j).Text) + 1
            AbroadDir = (hg1 - n) / 2
        ElseIf stTable(i).stCell(j).Algnmnt = 3 Then      '文字：あり-鉛直方向配置'
            hg1 = stTable(i).Hrate(stTable(i).stCell(j).stHome.EnEdg.Y) - stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1)
            n = UBound(stTable(i).stCell(j).Text) + 1
            ' Alignment 3 pushes the text to the bottom: 4 rows with 1 line give an offset of 3
            ' rows.
            AbroadDir = hg1 - n
        Else        'Stick with RowHeight Low Level
            ' Any other alignment starts the text in the first row.
            AbroadDir = 0
        End If

        ' Text is anchored at the cell's top-left corner on the raw axis point, without the border
        ' offsets.
        moji3.ptX = basptX1 + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
        moji3.ptY = basptY1 + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
        ' Positive RtrnPtch: each line past JoEach is moved in both X and Y, and lines before it
        ' are written unchanged; the method then returns.
        If RtrnPtch > 0 Then
            '中身の数
            rimit = UBound(stTable(i).stCell(j).Text)
            For ii1 = 0 To rimit           '文章中、または、追加の指示：改行orページ変え
                moji4 = stTable(i).stCell(j).Text(ii1) '文字列
                stBaseX = moji3.ptX
                ' Line ii1 sits ii1 + AbroadDir rows below the anchor.
                stBaseY = moji3.ptY - (ii1 * RowHeight + AbroadDir * RowHeight) / dScale
                If stBaseY < JoEach Then
                    stBaseX = stBaseX + RtrnPtch
                    stBaseY = stBaseY + JoEdgPrpY
                    If kk = -1 Then
                        LastBack1 = UBound(sArrayJ)
                        ' A text command holds the "ch" tag, the position, the fields 1 and 0, and
                        ' the text after a single double-quote character.
                        sArrayJ(LastBack1) = "ch " & stBaseX & " " & stBaseY & " " & 1 & " " & 0 & " " & """" & moji4
                        ReDim Preserve sArrayJ(LastBack1 + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "ch " & stBaseX & " " & stBaseY & " " & 1 & " " & 0 & " " & """" & moji4
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                Else
                    If kk = -1 Then
                        LastBack1 = UBound(sArrayJ)
                        sArrayJ(LastBack1) = "ch " & stBaseX & " " & stBaseY & " " & 1 & " " & 0 & " " & """" & moji4
                        ReDim Preserve sArrayJ(LastBack1 + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "ch " & stBaseX & " " & stBaseY & " " & 1 & " " & 0 & " " & """" & moji4
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            Next ii1
            Exit Sub
        End If
        ' With -1, only text lines not past JoEach are written; the method then returns.
        If RtrnPtch = -1 Then
            '中身の数
            rimit = UBound(stTable(i).stCell(j).Text)
            For ii1 = 0 To rimit           '文章中、または、追加の指示：改行orページ変え
                moji4 = stTable(i).stCell(j).Text(ii1) '文字列
                stBaseX = moji3.ptX
                stBaseY = moji3.ptY - (ii1 * RowHeight + AbroadDir * RowHeight) / dScale
                If Not (stBaseY < JoEach) Then
                    If kk = -1 Then
                        LastBack1 = UBound(sArrayJ)
                        sArrayJ(LastBack1) = "ch " & stBaseX & " " & stBaseY & " " & 1 & " " & 0 & " " & """" & moji4
                        ReDim Preserve sArrayJ(LastBack1 + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "ch " & stBaseX & " " & stBaseY & " " & 1 & " " & 0 & " " & """" & moji4
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            Next ii1
            Exit Sub
        End If
        '=================================頭の領域="X"の場合
        If RtrnPtch = -2 Then
            ' For -2 the text anchor uses the X axis of MakeEachText(0) and the raw Y of entry
            ' num.
            basptX1 = MakeEachText(0).Axis.ptX / dScale
            basptY1 = MakeEachText(num).Axis.ptY / dScale * -1
            '20120502一行目のPtchを１行目のPtchにしてしまうことも可能であるが逆にOutputBunchuDefault()が複雑になってしまう。2行目は不可のため。
            moji3.ptX = basptX1 + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
            moji3.ptY = basptY1 + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
            j2 = UBound(stTable(i).stCell(j).Text)
            For ii1 = 0 To j2             '文章中、または、追加の指示：改行orページ変え
                moji4 = stTable(i).stCell(j).Text(ii1) '文字列
                stBaseX = moji3.ptX
                stBaseY = moji3.ptY - (ii1 * RowHeight + AbroadDir * RowHeight) / dScale
                ' In this mode only lines past JoEach are written, shifted in Y alone; lines
                ' before the threshold produce nothing.
                If stBaseY < JoEach Then
                    stBaseY = stBaseY + JoEdgPrpY
                    If kk = -1 Then
                        LastBack1 = UBound(sArrayJ)
                        sArrayJ(LastBack1) = "ch " & stBaseX & " " & stBaseY & " " & 1 & " " & 0 & " " & """" & moji4
                        ReDim Preserve sArrayJ(LastBack1 + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "ch " & stBaseX & " " & stBaseY & " " & 1 & " " & 0 & " " & """" & moji4
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            Next ii1
            Exit Sub
        End If

        ' Default mode: every line is written to sArrayJ at its computed place, whatever kk is.
        j2 = UBound(stTable(i).stCell(j).Text)
        For ii1 = 0 To j2             '文章中、または、追加の指示：改行orページ変え
            moji4 = stTable(i).stCell(j).Text(ii1) '文字列
            stBaseX = moji3.ptX
            stBaseY = moji3.ptY - (ii1 * RowHeight + AbroadDir * RowHeight) / dScale
            LastBack = UBound(sArrayJ)
            sArrayJ(LastBack) = "ch " & stBaseX & " " & stBaseY & " " & 1 & " " & 0 & " " & """" & moji4
            ReDim Preserve sArrayJ(LastBack + 1)
        Next ii1
    End Sub

End Class
