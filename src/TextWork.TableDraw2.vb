Partial Public Class TextWork

#Region "TableDraw2"
    ''' <summary>
    ''' Jw_cad file twin of TableDraw2A: the bottom and right edges of cell j, each skipped when
    ''' LineX or LineY already holds it, appended as "x1 y1 x2 y2" to sArrayJ (kk = -1) or to row
    ''' kk - 1 of sArrayAll. The in-place mode writes to sArrayJ whatever kk is.
    ''' </summary>
    Public Sub TableDraw2(ByVal num As Double, ByVal i As Integer, ByVal j As Integer, ByVal RtrnPtch As Double, ByVal kk As Integer)
        Dim LastBack As Integer
        Dim y1 As Double
        Dim y2 As Double
        Dim x1 As Double
        Dim x2 As Double
        Dim x3 As Double
        Dim y3 As Double
        Dim lin As Integer
        Dim x01 As Double
        Dim y01 As Double
        Dim x02 As Double
        Dim y02 As Double
        Dim x0 As Double
        Dim y0 As Double
        Dim JdgBox As Integer
        ' The origin is the axis point of text item num divided by dScale, with x moved left by
        ' half of StrWidth/dScale.
        x0 = Hairetsu.MakeEachText(CInt(num)).Axis.ptX / Hairetsu.dScale - Hairetsu.StrWidth / Hairetsu.dScale / 2
        ' y is negated, so lower rows give smaller y. The origin is then raised by ((RowHeight -
        ' StrHeight)/sExtndPrp + StrHeight)/dScale. Example: RowHeight 10, StrHeight 4, sExtndPrp
        ' 2 and dScale 1 give a lift of 3 + 4 = 7.
        y0 = Hairetsu.MakeEachText(CInt(num)).Axis.ptY / Hairetsu.dScale * -1 + ((Hairetsu.RowHeight - Hairetsu.StrHeight) / sExtndPrp + Hairetsu.StrHeight) / Hairetsu.dScale

        ' bpYDfrnc is set only when a right edge crosses JoEach. It is the distance from the level
        ' one whole row under the row JoEach falls in down to the edge's bottom, and it is reused
        ' as the height of the continued part.
        Dim bpYDfrnc As Double
        ' JoEach is the y cut that decides which lines stay in place and which are moved or
        ' dropped. Being Single, it is rounded to single precision before it is compared with the
        ' Double coordinates.
        Dim JoEach As Single
        ' JoEdgPrpY is the y shift added to lines that are moved: a number of whole rows, divided
        ' by dScale.
        Dim JoEdgPrpY As Single

        ' Modes -1 and -2 take the cut from ZuwakuType: 0 uses the YukouAveRow figures and 1 the
        ' YukouRightRow figures. Any other ZuwakuType, or a non-positive RtrnPtch other than -1
        ' and -2, leaves JoEach and JoEdgPrpY at 0. Example: YukouAveRow 100, TopMargin 0,
        ' RowHeight 10 and dScale 1 give JoEach = -(100 + 0 + 7.5) = -107.5.
        If RtrnPtch = -1 Or RtrnPtch = -2 Then
            If Hairetsu.ZuwakuType = 0 Then
                JoEach = (Hairetsu.YukouAveRow + Hairetsu.TopMargin + Hairetsu.RowHeight * 0.75) / Hairetsu.dScale * -1
                JoEdgPrpY = Hairetsu.YukouAveRowNum * Hairetsu.RowHeight / Hairetsu.dScale
            ElseIf Hairetsu.ZuwakuType = 1 Then
                JoEach = (Hairetsu.YukouRightRow + Hairetsu.TopMargin + Hairetsu.RowHeight * 0.75) / Hairetsu.dScale * -1
                JoEdgPrpY = Hairetsu.YukouRightRowNum * Hairetsu.RowHeight / Hairetsu.dScale
            End If
        ElseIf RtrnPtch > 0 Then
            ' A positive RtrnPtch uses the YukouAveRow figures whatever ZuwakuType holds. Example:
            ' YukouAveRowNum 10 with RowHeight 10 at dScale 1 gives JoEdgPrpY = 100.
            JoEach = (Hairetsu.YukouAveRow + Hairetsu.TopMargin + Hairetsu.RowHeight * 0.75) / Hairetsu.dScale * -1
            JoEdgPrpY = Hairetsu.YukouAveRowNum * Hairetsu.RowHeight / Hairetsu.dScale
        End If


        ' Ptch and Hrate are read as boundaries: index StEdg.X - 1 is the left border of the
        ' cell's first column and EnEdg.X the right border of its last. Example: a cell over
        ' columns 2 to 3 runs from Ptch(1) to Ptch(3). Ptch is scaled by MmPerPnt and Hrate by
        ' RowHeight, both then divided by dScale.
        x1 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / Hairetsu.dScale
        ' The bottom edge lies at row boundary EnEdg.Y, negated like y0.
        y1 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.Y) * Hairetsu.RowHeight / Hairetsu.dScale * -1
        x2 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / Hairetsu.dScale
        y2 = y1

        JdgBox = 0


        ' The scan stops at the first stored horizontal line for which JdgLineIncruding returns
        ' True, and that match skips the whole bottom-edge block below.
        For lin = 0 To UBound(LineX)
            x01 = LineX(lin).StPoint.ptX
            y01 = LineX(lin).StPoint.ptY
            x02 = LineX(lin).EnPoint.ptX
            y02 = LineX(lin).EnPoint.ptY
            If Hairetsu.MyCal.JdgLineIncruding(x1, y1, x2, y2, x01, y01, x02, y02) = True Then
                JdgBox = 1
                Exit For
            End If
        Next lin


        If JdgBox = 0 Then
            ' With a positive RtrnPtch, a bottom edge above JoEach stays in place. One at or below
            ' JoEach is moved right by RtrnPtch and up by JoEdgPrpY, keeping its length.
            If RtrnPtch > 0 Then 'RtrnPtch > 0 のとき
                If y2 > JoEach Then
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        ' Each append writes into the current last slot and then grows the array
                        ' by one, so the slot after the newest line stays empty for the next
                        ' append. kk = -1 selects sArrayJ; any other kk selects row kk - 1 of
                        ' sArrayAll, so kk must lie between 1 and MaxSheetNum.
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ' ReDim Preserve can change only the last dimension, so MaxSheetNum - 1
                        ' must equal the existing first bound. The new column is added to every
                        ' sheet row, and the new slot in the other rows is Nothing.
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                Else
                    ' Worked example: RtrnPtch 50 and JoEdgPrpY 100 turn the edge
                    ' (0,-120)-(30,-120), which lies below JoEach -107.5, into (50,-20)-(80,-20).
                    x1 = x1 + RtrnPtch
                    y1 = y1 + JoEdgPrpY
                    x2 = x2 + RtrnPtch
                    y2 = y1
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            ElseIf RtrnPtch = -1 Then 'RtrnPtch = -1 のとき
                ' Mode -1 keeps only bottom edges strictly above JoEach, unshifted, and drops the
                ' rest.
                If y2 > JoEach Then
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            ElseIf RtrnPtch = -2 Then
                ' Mode -2 rebuilds the origin from the x axis of text item 0 and uses a fixed
                ' divisor 2 in place of sExtndPrp for the row gap. These x0 and y0 carry into the
                ' first right-edge computation below, although mode -2 recomputes them there
                ' anyway.
                x0 = Hairetsu.MakeEachText(0).Axis.ptX / Hairetsu.dScale - Hairetsu.StrWidth / 2 / Hairetsu.dScale
                y0 = Hairetsu.MakeEachText(CInt(num)).Axis.ptY / Hairetsu.dScale * -1 + ((Hairetsu.RowHeight - Hairetsu.StrHeight) / 2 + Hairetsu.StrHeight) / Hairetsu.dScale
                x1 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / Hairetsu.dScale
                y1 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.Y) * Hairetsu.RowHeight / Hairetsu.dScale * -1
                x2 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / Hairetsu.dScale
                y2 = y1

                ' Here only edges at or below JoEach are written, lifted by JoEdgPrpY but not
                ' moved sideways.
                If y2 <= JoEach Then
                    y1 = y1 + JoEdgPrpY
                    y2 = y1
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            Else
                ' Any other RtrnPtch (0, or a negative value other than -1 and -2) writes the edge
                ' unchanged, and always to sArrayJ even when kk names a sheet.
                LastBack = UBound(sArrayJ)
                sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                ReDim Preserve sArrayJ(LastBack + 1)
            End If
        End If

        ' The right edge is a vertical line at column boundary EnEdg.X. It runs from the top row
        ' boundary StEdg.Y - 1 (y1) to the bottom boundary EnEdg.Y (y2), so y1 is the upper end
        ' when Hrate grows with index.
        x1 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / Hairetsu.dScale
        y1 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.StEdg.Y - 1) * Hairetsu.RowHeight / Hairetsu.dScale * -1
        x2 = x1
        y2 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.Y) * Hairetsu.RowHeight / Hairetsu.dScale * -1

        JdgBox = 0

        ' The same duplicate test runs against LineY, and a match skips the whole right-edge
        ' block.
        For lin = 0 To UBound(LineY)
            x01 = LineY(lin).StPoint.ptX
            y01 = LineY(lin).StPoint.ptY
            x02 = LineY(lin).EnPoint.ptX
            y02 = LineY(lin).EnPoint.ptY

            If Hairetsu.MyCal.JdgLineIncruding(x1, y1, x2, y2, x01, y01, x02, y02) = True Then
                JdgBox = 1
                Exit For
            End If
        Next lin

        If JdgBox = 0 Then
            If RtrnPtch > 0 Then
                ' Three cases follow. If the top is below the cut, the whole edge is below and is
                ' moved right by RtrnPtch and up by JoEdgPrpY. If only the bottom is below, the
                ' edge crosses the cut and is split into three pieces. Otherwise the edge is
                ' written as is.
                If y1 < JoEach Then
                    x1 = x1 + RtrnPtch
                    y1 = y1 + JoEdgPrpY
                    x2 = x1
                    y2 = y2 + JoEdgPrpY
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                ElseIf y2 < JoEach Then
                    ' Worked example: with JoEach -107.5, RowHeight 10 and dScale 1, the reference
                    ' level is -107.5 - 2.5 = -110. An edge ending at y2 = -130 then gives
                    ' bpYDfrnc = -110 - (-130) = 20.
                    bpYDfrnc = y2 * -1 - (JoEach - Hairetsu.RowHeight * 0.25 / Hairetsu.dScale) * -1
                    x3 = x1
                    ' The first piece stays in place and runs from the top to y3, which is JoEach
                    ' offset by sUpBmExtndPrp of a row.
                    y3 = JoEach + Hairetsu.RowHeight * sUpBmExtndPrp / Hairetsu.dScale
                    '上に空白が出来る場合
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x3 & " " & y3
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x3 & " " & y3
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If

                    ' The second piece is moved right by RtrnPtch with its bottom lifted by
                    ' JoEdgPrpY. Its top lies bpYDfrnc plus the y0 lift above that bottom.
                    ' Example: -130 lifted by 100 gives -30, and with bpYDfrnc 20 and a lift of 7
                    ' the top is -3.
                    x1 = x1 + RtrnPtch
                    y2 = y2 + JoEdgPrpY

                    y1 = y2 + bpYDfrnc + (Hairetsu.RowHeight - Hairetsu.StrHeight) / sExtndPrp / Hairetsu.dScale + Hairetsu.StrHeight / Hairetsu.dScale
                    x2 = x1
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                    ' The third piece extends the moved line upward from that top by RowHeight *
                    ' sUpBmExtndPrp / dScale, the same offset that y3 adds to JoEach.
                    y2 = y1
                    y1 = y1 + Hairetsu.RowHeight * sUpBmExtndPrp / Hairetsu.dScale
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                Else
                    ' An edge lying entirely at or above JoEach is written unchanged.
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            ElseIf RtrnPtch = -1 Then
                ' Mode -1 drops right edges whose top is below JoEach. An edge that crosses the
                ' cut is cut off at y3, as the in-place piece above is. An edge fully above the
                ' cut is written whole.
                If Not (y1 < JoEach) Then
                    If y2 < JoEach Then
                        x3 = x1
                        y3 = JoEach + Hairetsu.RowHeight * sUpBmExtndPrp / Hairetsu.dScale
                        If kk = -1 Then
                            LastBack = UBound(sArrayJ)
                            sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x3 & " " & y3
                            ReDim Preserve sArrayJ(LastBack + 1)
                        Else
                            LastBack = sArrayAll.GetLength(1) - 1
                            sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x3 & " " & y3
                            ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                        End If
                    Else
                        If kk = -1 Then
                            LastBack = UBound(sArrayJ)
                            sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                            ReDim Preserve sArrayJ(LastBack + 1)
                        Else
                            LastBack = sArrayAll.GetLength(1) - 1
                            sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                            ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                        End If
                    End If
                End If
            ElseIf RtrnPtch = -2 Then
                ' Mode -2 recomputes the right edge from the origin built as in the bottom-edge
                ' branch: the x of text item 0 and divisor 2.
                x0 = Hairetsu.MakeEachText(0).Axis.ptX / Hairetsu.dScale - Hairetsu.StrWidth / 2 / Hairetsu.dScale
                y0 = Hairetsu.MakeEachText(CInt(num)).Axis.ptY / Hairetsu.dScale * -1 + ((Hairetsu.RowHeight - Hairetsu.StrHeight) / 2 + Hairetsu.StrHeight) / Hairetsu.dScale
                x1 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / Hairetsu.dScale
                y1 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.StEdg.Y - 1) * Hairetsu.RowHeight / Hairetsu.dScale * -1
                x2 = x1
                y2 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.Y) * Hairetsu.RowHeight / Hairetsu.dScale * -1

                ' An edge whose top is below the cut is lifted by JoEdgPrpY with no sideways move.
                If y1 < JoEach Then
                    y1 = y1 + JoEdgPrpY
                    x2 = x1
                    y2 = y2 + JoEdgPrpY
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                ElseIf y2 < JoEach Then
                    ' For a crossing edge, only the lower continuation is written. Its two pieces
                    ' are built like the second and third pieces of the positive mode, without the
                    ' RtrnPtch shift. The part above the cut, and any edge fully above it, is not
                    ' written in this mode.
                    bpYDfrnc = y2 * -1 - (JoEach - Hairetsu.RowHeight * 0.25 / Hairetsu.dScale) * -1

                    y2 = y2 + JoEdgPrpY

                    y1 = y2 + bpYDfrnc + (Hairetsu.RowHeight - Hairetsu.StrHeight) / sExtndPrp / Hairetsu.dScale + Hairetsu.StrHeight / Hairetsu.dScale
                    x2 = x1
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                    y2 = y1
                    y1 = y1 + Hairetsu.RowHeight * sUpBmExtndPrp / Hairetsu.dScale
                    If kk = -1 Then
                        LastBack = UBound(sArrayJ)
                        sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayJ(LastBack + 1)
                    Else
                        LastBack = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, LastBack + 1)
                    End If
                End If
            Else
                ' As with the bottom edge, any other RtrnPtch writes the right edge unchanged to
                ' sArrayJ regardless of kk.
                LastBack = UBound(sArrayJ)
                sArrayJ(LastBack) = "" & x1 & " " & y1 & " " & x2 & " " & y2
                ReDim Preserve sArrayJ(LastBack + 1)
            End If
        End If
    End Sub
#End Region

End Class
