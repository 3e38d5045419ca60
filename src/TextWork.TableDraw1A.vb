' Draws one cell of a table from stTable: its top border, its left border and its lines of text.
' Everything is placed relative to the anchor of MakeEachText(num), divided by dScale, with y
' negated so that rows run downward. RtrnPtch decides what happens to anything below the y limit
' NgRight: a positive value moves it right by RtrnPtch and up by NgTop, -1 drops it, -2 keeps only
' that lower part lifted by NgTop, and any other value draws everything where it is. Each segment
' or text goes straight into the AutoCAD model space when kk is -1, or otherwise is stored as a
' string in row kk - 1 of sArrayAll. The unmoved top and left borders are also kept in LineX(j)
' and LineY(j).
Imports ClassLibraryThings

Partial Public Class TextWork

    ''' <summary>
    ''' num selects the anchor in MakeEachText, i the table and j the cell, and kk is a 1-based row
    ''' of sArrayAll or -1 for direct drawing. The cell's stHome.StEdg.X and StEdg.Y must be at
    ''' least 1, because each is used minus one as an index into Ptch and Hrate.
    ''' </summary>
    Public Sub TableDraw1A(ByVal num As Double, ByVal i As Integer, ByVal j As Integer, ByVal RtrnPtch As Double, ByVal kk As Integer)
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim NgRight As Double
        Dim NgTop As Double
        '---標高・寸法定数---
        Dim o As Single '小数部分
        Dim Hyoukou As Double
        '----------textpoint変数 外形寸法 -------
        '-----BasePoint---基本となるポイント------------------
        Dim x0 As Double '延長寸法基準点
        Dim y0 As Double
        Dim xx0 As Double '外形寸法基準点
        Dim yy0 As Double
        ''******************************
        '-------------------------
        Dim x As Double
        Dim y As Double
        Dim xx As Double
        Dim yy As Double
        '11'---頭を作る（横線１）-----------------------
        Dim Bx As Double
        Dim By As Double
        Dim Ex As Double
        Dim Ey As Double
        '*******************************
        Dim Bxx As Double
        Dim Byy As Double
        Dim Exx As Double
        Dim Eyy As Double

        ' NgRight is the y limit in drawing units; since y is negated, a smaller value lies lower
        ' on the sheet. NgTop is the height of the usable band of rows, used to lift moved content
        ' back to the top. Example: RowHeight 10, dScale 1 and YukouAveRowNum 20 give NgTop = 200.
        ' For a ZuwakuType other than 0 or 1, or an RtrnPtch of 0 or below -2, both values stay 0.
        If RtrnPtch = -1 Or RtrnPtch = -2 Then
            If ZuwakuType = 0 Then
                NgRight = (YukouAveRow + Hairetsu.TopMargin + RowHeight * 0.75) / dScale * -1 + returnPnt(1)
                NgTop = YukouAveRowNum * RowHeight / dScale
            ElseIf ZuwakuType = 1 Then
                NgRight = (YukouRightRow + Hairetsu.TopMargin + RowHeight * 0.75) / dScale * -1 + returnPnt(1)
                NgTop = YukouRightRowNum * RowHeight / dScale
            End If
        ElseIf RtrnPtch > 0 Then
            ' A positive RtrnPtch always uses the YukouAveRow values, whatever ZuwakuType is.
            NgRight = (YukouAveRow + Hairetsu.TopMargin + RowHeight * 0.75) / dScale * -1 + returnPnt(1)
            NgTop = YukouAveRowNum * RowHeight / dScale
        End If
        '-------------------
        x0 = MakeEachText(num).Axis.ptX / dScale - StrWidth / 2 / dScale + returnPnt(0)
        y0 = MakeEachText(num).Axis.ptY / dScale * -1 + ((RowHeight - StrHeight) / sExtndPrp + StrHeight) / dScale + returnPnt(1)
        xx0 = MakeEachText(num).Axis.ptX / dScale + returnPnt(0)
        yy0 = MakeEachText(num).Axis.ptY / dScale * -1 + returnPnt(1)
        '---頭を作る（横線１）-----------------------
        Bx = x0 + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
        By = y0 + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
        Ex = x0 + stTable(i).Ptch(stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / dScale
        Ey = By
        Eyy = y0 + stTable(i).Hrate(stTable(i).stCell(j).stHome.EnEdg.Y) * RowHeight / dScale * -1
        '----
        LineX(j).StPoint.ptX = Bx
        LineX(j).StPoint.ptY = By
        LineX(j).EnPoint.ptX = Ex
        LineX(j).EnPoint.ptY = Ey
        '********************************
        'RtrnPtch=-2は縦を逆にしてセルを戻す
        If RtrnPtch > 0 Then
            ' The whole top border lies below the limit, so it is moved right by RtrnPtch and
            ' lifted by NgTop.
            If By < NgRight Then
                Bx = Bx + RtrnPtch
                By = By + NgTop
                Ex = Ex + RtrnPtch
                Ey = By
                '*************************************************
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    ' Appending to sArrayAll: the last column is always the empty slot. The string
                    ' is written there for sheet kk - 1, and then one more column is added for
                    ' every row.
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                    ' ReDim Preserve can only change the last dimension, so the first dimension of
                    ' sArrayAll must already equal MaxSheetNum.
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
                '*************************************************
            ElseIf Eyy < NgRight Then
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
                Bx = Bx + RtrnPtch
                By = By + NgTop
                Ex = Ex + RtrnPtch
                Ey = By
                '******************
                If By > TopMargin / dScale * -1 Then
                Else
                    If kk = -1 Then
                        StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                        EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        l = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                    End If
                End If
                '********************
            Else
                '*************************************************
                If kk = -1 Then
                    ' The cell lies wholly above the limit, so its top border is drawn unchanged.
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
                '*************************************************
            End If
        ElseIf RtrnPtch = -1 Then
            ' With -1, a top border below the limit is simply left out.
            If By < NgRight Then
            Else
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
            End If
        ElseIf RtrnPtch = -2 Then
            ' With -2, the origin is rebuilt from the x of MakeEachText(0) and the gap is split by
            ' 2 instead of sExtndPrp. LineX(j) still holds the earlier values.
            x0 = MakeEachText(0).Axis.ptX / dScale - StrWidth / 2 / dScale + returnPnt(0)
            y0 = MakeEachText(num).Axis.ptY / dScale * -1 + ((RowHeight - StrHeight) / 2 + StrHeight) / dScale + returnPnt(1)
            Bx = x0 + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
            By = y0 + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
            Ex = x0 + stTable(i).Ptch(stTable(i).stCell(j).stHome.EnEdg.X) * MmPerPnt / dScale
            Ey = By
            ' A top border below the limit is lifted by NgTop without any change in x.
            If By < NgRight Then
                By = By + NgTop
                Ey = By
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If

            ElseIf Eyy < NgRight Then
                ' For a cell crossing the limit, the lifted border is drawn only at or below the
                ' top margin. Under -2, a cell wholly above the limit gets no top border at all.
                By = By + NgTop
                Ey = By
                If By <= TopMargin / dScale * -1 Then
                    If kk = -1 Then
                        StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                        EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        l = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                    End If
                End If
            End If
        Else
            ' Any other RtrnPtch ignores kk and always draws straight to the model space.
            StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
            EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
            acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
        End If
        '-------------
        '縦線１（左側）
        Bx = x0 + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
        By = y0 + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
        Ex = Bx
        Ey = y0 + stTable(i).Hrate(stTable(i).stCell(j).stHome.EnEdg.Y) * RowHeight / dScale * -1
        LineY(j).StPoint.ptX = Bx
        LineY(j).StPoint.ptY = By
        LineY(j).EnPoint.ptX = Ex
        LineY(j).EnPoint.ptY = Ey
        '*************************************

        If RtrnPtch > 0 Then
            ' The whole left border lies below the limit, so both of its ends are moved by the
            ' same offsets.
            If By < NgRight Then
                Bx = Bx + RtrnPtch
                By = By + NgTop
                Ex = Bx
                Ey = Ey + NgTop
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
            ElseIf Ey < NgRight Then
                ' The border crosses the limit and is split in two. Hyoukou is how far the bottom
                ' reaches past a point a quarter row above NgRight. Example: dScale 1, RowHeight
                ' 10, NgRight -100 and Ey -120 give 120 - 102.5 = 17.5.
                Hyoukou = Ey * -1 - (NgRight - RowHeight * 0.25 / dScale) * -1
                Exx = Bx
                ' The upper piece stops at NgRight plus sUpBmExtndPrp rows. With the figures above
                ' and sUpBmExtndPrp 0.5, that is -95.
                Eyy = NgRight + RowHeight * sUpBmExtndPrp / dScale
                '*************************************************
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Exx : EndPoint(1) = Eyy : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Exx & " " & Eyy
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
                '*************************************************
                Bxx = Bx + RtrnPtch
                Byy = Ey + NgTop
                Bx = Bxx
                By = Byy + Hyoukou + ((RowHeight - StrHeight) / sExtndPrp + StrHeight) / dScale
                '*************************************************
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Bxx : EndPoint(1) = Byy : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Bxx & " " & Byy
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
                '*************************************************
                Byy = By
                By = Byy + RowHeight * sUpBmExtndPrp / dScale
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Bxx : EndPoint(1) = Byy : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Bxx & " " & Byy
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
            Else
                '********************
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
            End If
        ElseIf RtrnPtch = -1 Then
            ' With -1, a left border that starts below the limit is dropped. One that crosses the
            ' limit is cut short at the same end point as the upper piece in the positive case.
            If By >= NgRight Then
                If Ey < NgRight Then
                    Hyoukou = Ey * -1 - (NgRight * -1)
                    Exx = Bx
                    Eyy = NgRight + RowHeight * sUpBmExtndPrp / dScale
                    If kk = -1 Then
                        StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                        EndPoint(0) = Exx : EndPoint(1) = Eyy : EndPoint(2) = 0#
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        l = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, l) = Bx & " " & By & " " & Exx & " " & Eyy
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                    End If
                Else
                    If kk = -1 Then
                        StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                        EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                        acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                    Else
                        l = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                    End If
                End If
            Else
            End If
        ElseIf RtrnPtch = -2 Then
            ' The -2 origin is rebuilt the same way as for the top border, before the left
            ' border's ends are computed again.
            x0 = MakeEachText(0).Axis.ptX / dScale - StrWidth / 2 / dScale + returnPnt(0)
            y0 = MakeEachText(num).Axis.ptY / dScale * -1 + ((RowHeight - StrHeight) / 2 + StrHeight) / dScale + returnPnt(1)
            Bx = x0 + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
            By = y0 + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
            Ex = Bx
            Ey = y0 + stTable(i).Hrate(stTable(i).stCell(j).stHome.EnEdg.Y) * RowHeight / dScale * -1
            ' A border wholly below the limit is lifted by NgTop only. A border wholly above the
            ' limit is not drawn under -2.
            If By < NgRight Then
                By = By + NgTop
                Ex = Bx
                Ey = Ey + NgTop
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Ex & " " & Ey
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
            ElseIf Ey < NgRight Then
                ' For a crossing border, -2 draws only the lifted lower piece and its upward
                ' extension, both in the same column; the upper piece is left to the -1 pass.
                Hyoukou = Ey * -1 - (NgRight - RowHeight * 0.25 / dScale) * -1
                Bxx = Bx
                Byy = Ey + NgTop
                Bx = Bxx
                By = Byy + Hyoukou + ((RowHeight - StrHeight) / sExtndPrp + StrHeight) / dScale
                '*************************************************
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Bxx : EndPoint(1) = Byy : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Bxx & " " & Byy
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
                '*************************************************
                Byy = By
                By = Byy + RowHeight * sUpBmExtndPrp / dScale
                '*************************************************
                If kk = -1 Then
                    StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
                    EndPoint(0) = Bxx : EndPoint(1) = Byy : EndPoint(2) = 0#
                    acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
                Else
                    l = sArrayAll.GetLength(1) - 1
                    sArrayAll(kk - 1, l) = Bx & " " & By & " " & Bxx & " " & Byy
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                End If
            Else
            End If
        Else
            ' Direct drawing, regardless of kk, for any other RtrnPtch.
            StartPoint(0) = Bx : StartPoint(1) = By : StartPoint(2) = 0#
            EndPoint(0) = Ex : EndPoint(1) = Ey : EndPoint(2) = 0#
            acadApp.ActiveDocument.ModelSpace.AddLine(StartPoint, EndPoint)
        End If
        '********************************
        '-----罫線を作る------------------------------------------------------------------
        Select Case stTable(i).stCell(j).Algnmnt
            ' Centre alignment: NN is the number of rows the cell spans and m the number of text
            ' lines. o is the blank rows above the text. Example: NN 4 and m 1 give o = 1.5.
            Case 1 '真ん中揃え
                Dim NN As Integer
                NN = stTable(i).Hrate(stTable(i).stCell(j).stHome.EnEdg.Y) - stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1)
                m = UBound(stTable(i).stCell(j).Text) + 1
                o = (NN - m) / 2
            ' Bottom alignment puts all the spare rows above the text. Example: NN 4 and m 1 give
            ' o = 3.
            Case 3 '下揃え
                Dim NN As Integer
                NN = stTable(i).Hrate(stTable(i).stCell(j).stHome.EnEdg.Y) - stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1)
                m = UBound(stTable(i).stCell(j).Text) + 1
                o = (NN - m)
            ' Any other alignment starts the text on the cell's first row.
            Case Else
                o = 0
        End Select
        ' xx and yy are the cell's top-left corner measured from the bare anchor. Text lines step
        ' down from this point.
        xx = xx0 + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
        yy = yy0 + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
        If RtrnPtch > 0 Then
            ' Each text line k sits k + o rows below the cell top. Lines are moved one by one, so
            ' a cell's text can be split between two columns.
            For k = 0 To UBound(stTable(i).stCell(j).Text)
                Dim moji4 As String = stTable(i).stCell(j).Text(k)
                x = xx
                y = yy - ((k * RowHeight) + o * RowHeight) / dScale
                If y < NgRight Then
                    x = x + RtrnPtch
                    y = y + NgTop
                    '*************************************************
                    If kk = -1 Then
                        TextPoint(0) = x : TextPoint(1) = y
                        If moji4 <> "" Then
                            acadApp.ActiveDocument.ModelSpace.AddText(moji4, TextPoint, TextH)
                        End If
                    Else
                        ' A stored text entry has the form ch x y 1 0 followed by a double quote
                        ' and the text. Empty lines are stored too, while direct drawing skips
                        ' them.
                        l = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, l) = "ch " & x & " " & y & " " & 1 & " " & 0 & " " & Chr(34) & moji4
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                    End If
                    '*************************************************
                Else
                    '*************************************************
                    If kk = -1 Then
                        TextPoint(0) = x : TextPoint(1) = y
                        If moji4 <> "" Then
                            acadApp.ActiveDocument.ModelSpace.AddText(moji4, TextPoint, TextH)
                        End If
                    Else
                        l = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, l) = "ch " & x & " " & y & " " & 1 & " " & 0 & " " & Chr(34) & moji4
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                    End If
                    '*************************************************
                End If
            Next
        ElseIf RtrnPtch = -1 Then
            ' With -1, lines below the limit are dropped and the rest are kept in place.
            For k = 0 To UBound(stTable(i).stCell(j).Text)
                Dim moji4 As String = stTable(i).stCell(j).Text(k)
                x = xx
                y = yy - ((k * RowHeight) + o * RowHeight) / dScale
                If y < NgRight Then
                Else
                    If kk = -1 Then
                        TextPoint(0) = x : TextPoint(1) = y
                        If moji4 <> "" Then
                            acadApp.ActiveDocument.ModelSpace.AddText(moji4, TextPoint, TextH)
                        End If
                    Else
                        l = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, l) = "ch " & x & " " & y & " " & 1 & " " & 0 & " " & Chr(34) & moji4
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                    End If
                End If
            Next
        ElseIf RtrnPtch = -2 Then
            ' With -2, the text anchor uses the x of MakeEachText(0) without the half-StrWidth
            ' offset and the y of MakeEachText(num).
            x0 = MakeEachText(0).Axis.ptX / dScale + returnPnt(0)
            y0 = MakeEachText(num).Axis.ptY / dScale * -1 + returnPnt(1)
            xx = x0 + stTable(i).Ptch(stTable(i).stCell(j).stHome.StEdg.X - 1) * MmPerPnt / dScale
            yy = y0 + stTable(i).Hrate(stTable(i).stCell(j).stHome.StEdg.Y - 1) * RowHeight / dScale * -1
            For k = 0 To UBound(stTable(i).stCell(j).Text)
                Dim moji4 As String = stTable(i).stCell(j).Text(k)
                x = xx
                y = yy - ((k * RowHeight) + o * RowHeight) / dScale
                ' Only lines below the limit are output, lifted by NgTop; lines above it are left
                ' to the -1 pass.
                If y < NgRight Then
                    y = y + NgTop
                    If kk = -1 Then
                        TextPoint(0) = x : TextPoint(1) = y
                        If moji4 <> "" Then
                            acadApp.ActiveDocument.ModelSpace.AddText(moji4, TextPoint, TextH)
                        End If
                    Else
                        l = sArrayAll.GetLength(1) - 1
                        sArrayAll(kk - 1, l) = "ch " & x & " " & y & " " & 1 & " " & 0 & " " & Chr(34) & moji4
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, l + 1)
                    End If
                End If
            Next
        Else
            ' For any other RtrnPtch, every non-empty line is drawn straight into the model space.
            For k = 0 To UBound(stTable(i).stCell(j).Text)
                Dim moji4 As String = stTable(i).stCell(j).Text(k)
                x = xx
                y = yy - ((k * RowHeight) + o * RowHeight) / dScale
                '*************************************************
                TextPoint(0) = x : TextPoint(1) = y
                If moji4 <> "" Then
                    acadApp.ActiveDocument.ModelSpace.AddText(moji4, TextPoint, TextH)
                End If
                '*************************************************
            Next
        End If
    End Sub

End Class
