Imports System.Math
Imports AutoCAD

Partial Public Class TextWork

#Region "TableDraw2A"
    ''' <summary>
    ''' Draws two edges of cell j of table i: first its bottom edge, then its right edge. RtrnPtch
    ''' sets how each edge is treated against the limit line GyouBuff. kk sets where each segment
    ''' goes: -1 adds it to the active document's model space. Any other value appends an "x1 y1 x2
    ''' y2" string to row kk - 1 of sArrayAll, so kk then acts as a 1-based sheet number and must
    ''' lie between 1 and MaxSheetNum.
    ''' </summary>
    Public Sub TableDraw2A(ByVal num As Double, ByVal i As Integer, ByVal j As Integer, ByVal RtrnPtch As Double, ByVal kk As Integer)
        Dim kr As Integer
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
        ' Sets the cell's origin in drawing units from the axis of text num. As with the text
        ' commands in TextOut, Y is negated, so the drawing's Y runs upward. X is moved left by
        ' half a character width, and both values are offset by returnPnt.
        x0 = Hairetsu.MakeEachText(CInt(num)).Axis.ptX / Hairetsu.dScale - Hairetsu.StrWidth / Hairetsu.dScale / 2 + returnPnt(0)
        ' The extra term lifts the origin by (RowHeight - StrHeight) / sExtndPrp + StrHeight. With
        ' RowHeight 10, StrHeight 4 and sExtndPrp 2, that is 7 layout units, then divided by
        ' dScale.
        y0 = Hairetsu.MakeEachText(CInt(num)).Axis.ptY / Hairetsu.dScale * -1 + ((Hairetsu.RowHeight - Hairetsu.StrHeight) / sExtndPrp + Hairetsu.StrHeight) / Hairetsu.dScale + returnPnt(1)

        Dim bpYDfrnc As Double
        Dim GyouBuff As Double
        Dim GyouNumber As Double

        ' GyouBuff is YukouAveRow, or YukouRightRow when ZuwakuType is 1, plus TopMargin plus
        ' three quarters of a row. It is negated, scaled and offset by returnPnt(1). GyouNumber is
        ' the height of YukouAveRowNum, or YukouRightRowNum, rows in drawing units. RtrnPtch > 0
        ' always takes the Ave values. For RtrnPtch 0, or for -1 and -2 with a ZuwakuType other
        ' than 0 or 1, both stay 0.
        If RtrnPtch = -1 Or RtrnPtch = -2 Then
            If Hairetsu.ZuwakuType = 0 Then
                GyouBuff = (Hairetsu.YukouAveRow + Hairetsu.TopMargin + Hairetsu.RowHeight * 0.75) / Hairetsu.dScale * -1 + returnPnt(1)
                GyouNumber = Hairetsu.YukouAveRowNum * Hairetsu.RowHeight / Hairetsu.dScale
            ElseIf Hairetsu.ZuwakuType = 1 Then
                GyouBuff = (Hairetsu.YukouRightRow + Hairetsu.TopMargin + Hairetsu.RowHeight * 0.75) / Hairetsu.dScale * -1 + returnPnt(1)
                GyouNumber = Hairetsu.YukouRightRowNum * Hairetsu.RowHeight / Hairetsu.dScale
            End If
        ElseIf RtrnPtch > 0 Then
            GyouBuff = (Hairetsu.YukouAveRow + Hairetsu.TopMargin + Hairetsu.RowHeight * 0.75) / Hairetsu.dScale * -1 + returnPnt(1)
            GyouNumber = Hairetsu.YukouAveRowNum * Hairetsu.RowHeight / Hairetsu.dScale
        End If


        ' The bottom edge runs from the column boundary before StEdg.X to the one at EnEdg.X, at
        ' row boundary EnEdg.Y. Ptch values are scaled by MmPerPnt and dScale, and Hrate values by
        ' RowHeight and dScale.
        x1 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / Hairetsu.dScale
        y1 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.Y) * Hairetsu.RowHeight / Hairetsu.dScale * -1
        x2 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / Hairetsu.dScale
        y2 = y1

        ' JdgBox becomes 1 when JdgLineIncruding returns True for this edge against any segment in
        ' LineX. In that case the edge is not drawn at all.
        JdgBox = 0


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


        ' Y grows upward here, so y2 > GyouBuff means the edge lies above the limit line.
        If JdgBox = 0 Then
            If RtrnPtch > 0 Then 'RtrnPtch > 0 のとき
                If y2 > GyouBuff Then
                    ' Every segment below repeats the same kk choice. Writing the last column and
                    ' then growing the second dimension by one always leaves a blank spare column
                    ' at the end of sArrayAll. TextOut skips blank cells when it writes the
                    ' combined file.
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                Else
                    ' An edge below the limit wraps: it moves right by RtrnPtch and up by
                    ' GyouNumber. With GyouBuff -100, GyouNumber 80 and y2 -120, the edge moves to
                    ' -40.
                    x1 = x1 + RtrnPtch
                    y1 = y1 + GyouNumber
                    x2 = x2 + RtrnPtch
                    y2 = y1
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                End If
            ElseIf RtrnPtch = -1 Then 'RtrnPtch = -1 のとき
                If y2 > GyouBuff Then
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                End If
            ElseIf RtrnPtch = -2 Then
                ' For -2, the origin is rebuilt from the X of text 0 instead of text num, with a
                ' fixed 2 in place of sExtndPrp. This overwrites x0 and y0, so the right edge
                ' computed after this block starts from these values.
                x0 = Hairetsu.MakeEachText(0).Axis.ptX / Hairetsu.dScale - Hairetsu.StrWidth / 2 / Hairetsu.dScale + returnPnt(0)
                y0 = Hairetsu.MakeEachText(CInt(num)).Axis.ptY / Hairetsu.dScale * -1 + ((Hairetsu.RowHeight - Hairetsu.StrHeight) / 2 + Hairetsu.StrHeight) / Hairetsu.dScale + returnPnt(1)
                x1 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / Hairetsu.dScale
                y1 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.Y) * Hairetsu.RowHeight / Hairetsu.dScale * -1
                x2 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / Hairetsu.dScale
                y2 = y1

                ' Only edges at or below the limit are drawn. They move up by GyouNumber, with no
                ' sideways shift.
                If y2 <= GyouBuff Then
                    y1 = y1 + GyouNumber
                    y2 = y1
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                End If
            Else
                StartPoint(0) = x1
                StartPoint(1) = y1
                StartPoint(2) = 0
                EndPoint(0) = x2
                EndPoint(1) = y2
                EndPoint(2) = 0
                acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
            End If
        End If

        ' The right edge lies on the column boundary at EnEdg.X. It runs from the row boundary
        ' before StEdg.Y (y1, the top) to the one at EnEdg.Y (y2, the bottom).
        x1 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / Hairetsu.dScale
        y1 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.StEdg.Y - 1) * Hairetsu.RowHeight / Hairetsu.dScale * -1
        x2 = x1
        y2 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.Y) * Hairetsu.RowHeight / Hairetsu.dScale * -1

        ' Runs the same check as for the bottom edge, this time against LineY.
        JdgBox = 0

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
                ' When the whole edge is below the limit, it moves right by RtrnPtch and up by
                ' GyouNumber, as the bottom edge does.
                If y1 < GyouBuff Then
                    x1 = x1 + RtrnPtch
                    y1 = y1 + GyouNumber
                    x2 = x1
                    y2 = y2 + GyouNumber
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                ElseIf y2 < GyouBuff Then
                    bpYDfrnc = y2 * -1 - (GyouBuff - Hairetsu.RowHeight * 0.25 / Hairetsu.dScale) * -1
                    x3 = x1
                    y3 = GyouBuff + Hairetsu.RowHeight * sUpBmExtndPrp / Hairetsu.dScale
                    '上に空白が出来る場合
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x3
                        EndPoint(1) = y3
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x3 & " " & y3
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If

                    x1 = x1 + RtrnPtch
                    y1 = y2 + GyouNumber
                    y2 = y2 + GyouNumber

                    ' Worked example with dScale 1, RowHeight 10, StrHeight 4, sExtndPrp 2,
                    ' sUpBmExtndPrp 0.2, GyouBuff -100, GyouNumber 80, y1 -90 and y2 -115.
                    ' bpYDfrnc is 12.5, and the top piece runs from -90 to -98. y2 becomes -35,
                    ' and y1 becomes -35 + 12.5 + 3 + 4 = -15.5.
                    y1 = y2 + bpYDfrnc + (Hairetsu.RowHeight - Hairetsu.StrHeight) / sExtndPrp / Hairetsu.dScale + Hairetsu.StrHeight / Hairetsu.dScale
                    x2 = x1
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                    ' The third segment extends the moved piece upward by sUpBmExtndPrp of a row.
                    ' In the example above it runs from -15.5 to -13.5.
                    y2 = y1
                    y1 = y1 + Hairetsu.RowHeight * sUpBmExtndPrp / Hairetsu.dScale
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                Else
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                End If
            ElseIf RtrnPtch = -1 Then
                ' With -1, an edge wholly below the limit is dropped. An edge that crosses the
                ' limit keeps only its top piece, from y1 to y3, and bpYDfrnc is not used
                ' afterward.
                If Not (y1 < GyouBuff) Then
                    If y2 < GyouBuff Then
                        bpYDfrnc = y2 * -1 - GyouBuff * -1
                        x3 = x1
                        y3 = GyouBuff + Hairetsu.RowHeight * sUpBmExtndPrp / Hairetsu.dScale
                        If kk = -1 Then
                            StartPoint(0) = x1
                            StartPoint(1) = y1
                            StartPoint(2) = 0
                            EndPoint(0) = x3
                            EndPoint(1) = y3
                            EndPoint(2) = 0
                            acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                        Else
                            kr = UBound(sArrayAll, 2)
                            sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x3 & " " & y3
                            ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                        End If
                    Else
                        If kk = -1 Then
                            StartPoint(0) = x1
                            StartPoint(1) = y1
                            StartPoint(2) = 0
                            EndPoint(0) = x2
                            EndPoint(1) = y2
                            EndPoint(2) = 0
                            acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                        Else
                            kr = UBound(sArrayAll, 2)
                            sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                            ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                        End If
                    End If
                End If
            ElseIf RtrnPtch = -2 Then
                ' Rebuilds x0, y0 and the right edge the same way as the -2 branch for the bottom
                ' edge.
                x0 = Hairetsu.MakeEachText(0).Axis.ptX / Hairetsu.dScale - Hairetsu.StrWidth / 2 / Hairetsu.dScale + returnPnt(0)
                y0 = Hairetsu.MakeEachText(CInt(num)).Axis.ptY / Hairetsu.dScale * -1 + ((Hairetsu.RowHeight - Hairetsu.StrHeight) / 2 + Hairetsu.StrHeight) / Hairetsu.dScale + returnPnt(1)
                x1 = x0 + Hairetsu.stTable(i).Ptch(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / Hairetsu.dScale
                y1 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.StEdg.Y - 1) * Hairetsu.RowHeight / Hairetsu.dScale * -1
                x2 = x1
                y2 = y0 + Hairetsu.stTable(i).Hrate(Hairetsu.stTable(i).stCell(j).stHome.EnEdg.Y) * Hairetsu.RowHeight / Hairetsu.dScale * -1

                ' When the whole edge is below the limit, it moves up by GyouNumber only. In this
                ' mode, an edge wholly above the limit is not drawn.
                If y1 < GyouBuff Then
                    y1 = y1 + GyouNumber
                    x2 = x1
                    y2 = y2 + GyouNumber
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                ElseIf y2 < GyouBuff Then
                    bpYDfrnc = y2 * -1 - (GyouBuff - Hairetsu.RowHeight * 0.25 / Hairetsu.dScale) * -1

                    y1 = y2 + GyouNumber
                    y2 = y2 + GyouNumber

                    y1 = y2 + bpYDfrnc + (Hairetsu.RowHeight - Hairetsu.StrHeight) / sExtndPrp / Hairetsu.dScale + Hairetsu.StrHeight / Hairetsu.dScale
                    x2 = x1
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                    y2 = y1
                    y1 = y1 + Hairetsu.RowHeight * sUpBmExtndPrp / Hairetsu.dScale
                    If kk = -1 Then
                        StartPoint(0) = x1
                        StartPoint(1) = y1
                        StartPoint(2) = 0
                        EndPoint(0) = x2
                        EndPoint(1) = y2
                        EndPoint(2) = 0
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        kr = UBound(sArrayAll, 2)
                        sArrayAll(kk - 1, kr) = x1 & " " & y1 & " " & x2 & " " & y2
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, kr + 1)
                    End If
                End If
            Else
                StartPoint(0) = x1
                StartPoint(1) = y1
                StartPoint(2) = 0
                EndPoint(0) = x2
                EndPoint(1) = y2
                EndPoint(2) = 0
                acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
            End If
        End If
    End Sub
#End Region

End Class
