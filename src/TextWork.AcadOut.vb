' Places text, tables and guide lines into the model space of a running AutoCAD session, and when
' a layout is active also writes a per-sheet text file of the same items. AcadOut attaches to
' AutoCAD, makes sure the HIDDEN linetype is loaded, and takes a base point from the user. It then
' works through shared class state: MakeEachText for texts, stTable for tables through the
' TableDraw helpers, and the HojosenFll, HojosenPrt and HojosenVrt line arrays. Drawn items are
' offset by the picked point, while the rows gathered in sArrayAll keep coordinates relative to
' the layout origin, one row per sheet. Option Strict Off is what lets the COM calls on acadApp
' bind late.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Text
Imports System.Drawing.Printing

Partial Public Class TextWork

    Public Sub AcadOut()
        'Acadに文字を出力する
        Dim DeltaPos As Double
        ' GetObject with no path attaches to an AutoCAD instance that is already running rather
        ' than starting one, so a drawing must be open before this is called.
        acadApp = GetObject(, "AutoCAD.Application")
        acadApp.Visible = True

        ' Both values are reset on every call, before any table drawing step below runs.
        sUpBmExtndPrp = 0.2
        sExtndPrp = 2

        Dim oldLt As Object
        With acadApp
            ' The current linetype is kept so it can be put back both right after the HIDDEN check
            ' and after the guide lines are drawn.
            oldLt = .ActiveDocument.ActiveLinetype
            ' Linetypes.Item raises an error when HIDDEN is not yet in the drawing; the error is
            ' caught so the type can be loaded from acad.lin and then selected.
            On Error Resume Next
            .ActiveDocument.ActiveLinetype = .ActiveDocument.Linetypes.Item("HIDDEN")
            If Err.Number <> 0 Then
                .ActiveDocument.Linetypes.Load("HIDDEN", "acad.lin")
                .ActiveDocument.ActiveLinetype = .ActiveDocument.Linetypes.Item("HIDDEN")
                Err.Clear()
            End If
            On Error GoTo 0
            ' Restoring at once means the HIDDEN step only guarantees the linetype exists; texts
            ' and tables keep the user's linetype, and HIDDEN is selected again only for guide
            ' lines.
            .ActiveDocument.ActiveLinetype = oldLt
            Form6.Show()
            ' Form6 stays open while GetPoint waits for the pick; returnPnt receives the X, Y, Z
            ' of the chosen point and is the offset for everything drawn.
            returnPnt = .ActiveDocument.Utility.GetPoint(, "配置点を指定: ")
            Form6.Close()
        End With


        '配置する文字情報の配列があればここに配列する

        If LayoutFlg = True Then



            For I = 0 To UBound(MakeEachText)
                ' The height is the same on every pass, e.g. sTextH 3.5 with AcadScl 1 gives 3.5
                ' drawing units.
                TextH = sTextH / AcadScl
                ' Only texts on the sheet being output are drawn; every text still reaches the
                ' file rows in the loop below.
                If MakeEachText(I).SheetNum = OutputShtNum Then
                    ' Layout units are divided by dScale and Y is negated, e.g. ptX 100, ptY 50,
                    ' dScale 10 and a picked point (200, 300) give (210, 295).
                    Dim ptX = MakeEachText(I).Axis.ptX / dScale + returnPnt(0)
                    Dim ptY = MakeEachText(I).Axis.ptY / dScale * -1 + returnPnt(1)


                    Dim contain = MakeEachText(I).Contains
                    TextPoint(0) = ptX
                    TextPoint(1) = ptY
                    ' Entries with empty contents take no text object.
                    If contain <> "" Then
                        With acadApp.ActiveDocument.ModelSpace
                            .AddText(contain, TextPoint, TextH)
                        End With
                    End If
                End If

                For J = 1 To MaxSheetNum
                    If MakeEachText(I).SheetNum = J Then

                        Dim contain = MakeEachText(I).Contains
                        Dim ptX = MakeEachText(I).Axis.ptX / dScale
                        Dim ptY = MakeEachText(I).Axis.ptY / dScale * -1
                        ' ReDim Preserve may only grow the last dimension, so the column index is
                        ' the text index I; the rows of other sheets keep an empty cell in that
                        ' column, which the writer skips.
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, I)
                        ' Coordinates here carry no picked-point offset; e.g. the numbers above
                        ' give ch 10 -5 1 0 "ABC, with only an opening double quote before the
                        ' contents.
                        sArrayAll(J - 1, I) = "ch" & " " & ptX & " " & ptY & " " & "1" & " " & "0" & " " & """" & contain

                    End If
                Next
            Next

            '表

            For I = 0 To UBound(stTable)
                Dim PstnNum As Integer
                Dim RowTxt As String
                If stTable(I).SheetNum = OutputShtNum Then
                    PstnNum = stTable(I).PstnNum
                    RowTxt = stTable(I).RowTxtAll

                    ' A PstnNum of -1 means no anchoring text entry, and a table with no row text
                    ' is also skipped.
                    If PstnNum <> -1 And RowTxt <> "" Then
                        ' PstnNum indexes MakeEachText, so the column count comes from the text
                        ' entry that anchors the table.
                        stTable(I).ClmnCnt = MakeEachText(PstnNum).ClmnCnt
                        ' Without Preserve, LineX and LineY are cleared and sized to one slot per
                        ' cell for each table, before either drawing pass.
                        ReDim LineX(UBound(stTable(I).stCell))
                        ReDim LineY(UBound(stTable(I).stCell))

                        ' A table whose column count matches the page gets DeltaPos -1. Otherwise
                        ' the column pitch is used: e.g. Column4(0) 20 and Column4(1) 120 with
                        ' dScale 10 give 10.
                        If stTable(I).ClmnCnt = CollumnNum Then
                            DeltaPos = -1
                            ' MmPerPnt is 0.35 times sRaitio, doubled for two columns, e.g. 0.7 vs
                            ' 0.35 at sRaitio 1; for any other CollumnNum it keeps its previous
                            ' value.
                            If CollumnNum = 2 Then
                                MmPerPnt = 0.35 * sRaitio * 2
                            ElseIf CollumnNum = 4 Then
                                MmPerPnt = 0.35 * sRaitio
                            End If
                        Else
                            If CollumnNum = 2 Then
                                DeltaPos = (Column2(1) - Column2(0)) / dScale
                                MmPerPnt = 0.35 * sRaitio * 2
                            ElseIf CollumnNum = 4 Then
                                DeltaPos = (Column4(1) - Column4(0)) / dScale
                                MmPerPnt = 0.35 * sRaitio
                            End If
                        End If

                        ' Every cell goes through the first pass before any cell reaches the
                        ' second.
                        For J = 0 To UBound(stTable(I).stCell)                'セルの中で処理
                            TableDraw1A(PstnNum, I, J, DeltaPos, -1)      '一文字ずつの処理
                        Next

                        For J = 0 To UBound(stTable(I).stCell)                'セルの中で処理
                            TableDraw2A(PstnNum, I, J, DeltaPos, -1)       'セル内の表線と文字
                        Next

                    End If
                End If

                ' The same selection is repeated per sheet for the file rows, passing the sheet
                ' number J to TableDraw1 and TableDraw2 where the A variants above get -1.
                For J = 1 To MaxSheetNum
                    If stTable(I).SheetNum = J Then
                        PstnNum = stTable(I).PstnNum
                        RowTxt = stTable(I).RowTxtAll

                        If PstnNum <> -1 And RowTxt <> "" Then
                            stTable(I).ClmnCnt = MakeEachText(PstnNum).ClmnCnt
                            ReDim LineX(UBound(stTable(I).stCell))
                            ReDim LineY(UBound(stTable(I).stCell))

                            If stTable(I).ClmnCnt = CollumnNum Then
                                DeltaPos = -1
                                If CollumnNum = 2 Then
                                    MmPerPnt = 0.35 * sRaitio * 2
                                ElseIf CollumnNum = 4 Then
                                    MmPerPnt = 0.35 * sRaitio
                                End If
                            Else
                                If CollumnNum = 2 Then
                                    DeltaPos = (Column2(1) - Column2(0)) / dScale
                                    MmPerPnt = 0.35 * sRaitio * 2
                                ElseIf CollumnNum = 4 Then
                                    DeltaPos = (Column4(1) - Column4(0)) / dScale
                                    MmPerPnt = 0.35 * sRaitio
                                End If
                            End If

                            For K = 0 To UBound(stTable(I).stCell)                'セルの中で処理
                                TableDraw1(PstnNum, I, K, DeltaPos, J)      '一文字ずつの処理
                            Next

                            For K = 0 To UBound(stTable(I).stCell)                'セルの中で処理
                                TableDraw2(PstnNum, I, K, DeltaPos, J)       'セル内の表線と文字
                            Next

                        End If
                    End If
                Next


            Next


            '上枠に跨った表のはみ出し
            For I = 0 To UBound(stTable)
                ' Tables from the previous sheet are run again with DeltaPos -2, but only when
                ' their column count matches; unlike above, empty row text does not exclude them.
                If OutputShtNum > 1 Then
                    If stTable(I).SheetNum = OutputShtNum - 1 Then
                        Dim PstnNum As Integer
                        PstnNum = stTable(I).PstnNum
                        If PstnNum <> -1 Then
                            stTable(I).ClmnCnt = MakeEachText(PstnNum).ClmnCnt
                            ReDim LineX(UBound(stTable(I).stCell))
                            ReDim LineY(UBound(stTable(I).stCell))

                            If stTable(I).ClmnCnt = CollumnNum Then
                                DeltaPos = -2
                                If CollumnNum = 2 Then
                                    MmPerPnt = 0.35 * sRaitio * 2
                                ElseIf CollumnNum = 4 Then
                                    MmPerPnt = 0.35 * sRaitio
                                End If
                                For J = 0 To UBound(stTable(I).stCell)                'セルの中で処理
                                    TableDraw1A(PstnNum, I, J, DeltaPos, -1)      '一文字ずつの処理
                                Next
                                For J = 0 To UBound(stTable(I).stCell)                'セルの中で処理
                                    TableDraw2A(PstnNum, I, J, DeltaPos, -1)      'セル内の表の線と文字
                                Next

                            End If
                        End If
                    End If
                End If

                If MaxSheetNum > 1 Then
                    ' Per sheet, a table on sheet J2 - 1 is handed to the file passes as sheet J2,
                    ' e.g. a table on sheet 1 is processed again for sheet 2.
                    For J2 = 2 To MaxSheetNum
                        If stTable(I).SheetNum = J2 - 1 Then
                            Dim PstnNum As Integer
                            PstnNum = stTable(I).PstnNum
                            If PstnNum <> -1 Then
                                stTable(I).ClmnCnt = MakeEachText(PstnNum).ClmnCnt
                                ReDim LineX(UBound(stTable(I).stCell))
                                ReDim LineY(UBound(stTable(I).stCell))

                                If stTable(I).ClmnCnt = CollumnNum Then
                                    DeltaPos = -2
                                    If CollumnNum = 2 Then
                                        MmPerPnt = 0.35 * sRaitio * 2
                                    ElseIf CollumnNum = 4 Then
                                        MmPerPnt = 0.35 * sRaitio
                                    End If
                                    For K = 0 To UBound(stTable(I).stCell)                'セルの中で処理
                                        TableDraw1(PstnNum, I, K, DeltaPos, J2)      '一文字ずつの処理
                                    Next
                                    For K = 0 To UBound(stTable(I).stCell)                'セルの中で処理
                                        TableDraw2(PstnNum, I, K, DeltaPos, J2)      'セル内の表の線と文字
                                    Next

                                End If
                            End If
                        End If
                    Next
                End If

            Next
        Else

            ' Without a layout, every text is placed regardless of sheet. The file rows only take
            ' the guide lines below and are not written.
            ReDim sArrayAll(MaxSheetNum - 1, 0)
            For I = 0 To UBound(MakeEachText)
                TextH = sTextH / AcadScl
                Dim ptX = MakeEachText(I).Axis.ptX / dScale + returnPnt(0)
                Dim ptY = MakeEachText(I).Axis.ptY / dScale * -1 + returnPnt(1)
                Dim contain = MakeEachText(I).Contains
                TextPoint(0) = ptX
                TextPoint(1) = ptY
                If contain <> "" Then
                    With acadApp.ActiveDocument.ModelSpace
                        .AddText(contain, TextPoint, TextH)
                    End With
                End If
            Next

            ' Without a layout, the single-width factor is used whatever CollumnNum holds.
            MmPerPnt = 0.35 * sRaitio


            For I = 0 To UBound(stTable)
                Dim PstnNum As Integer
                PstnNum = stTable(I).PstnNum
                Dim RowTxt As String
                RowTxt = stTable(I).RowTxtAll

                If PstnNum <> -1 And RowTxt <> "" Then
                    ReDim LineX(UBound(stTable(I).stCell))
                    ReDim LineY(UBound(stTable(I).stCell))

                    For J = 0 To UBound(stTable(I).stCell)                'セルの中で処理

                        ' DeltaPos stays 0 for every cell, and the second pass reuses it.
                        DeltaPos = 0
                        TableDraw1A(PstnNum, I, J, DeltaPos, -1)      '一文字ずつの処理


                    Next

                    For J = 0 To UBound(stTable(I).stCell)                'セルの中で処理

                        TableDraw2A(PstnNum, I, J, DeltaPos, -1)      'セル内の表の線と文字
                    Next

                End If

            Next

        End If

        ' Each guide line is drawn once and its relative coordinates are copied into the row of
        ' every sheet.
        If HojosenFlg Then

            ' Each sheet gets a marker plus an empty trailing column. With 3 columns and 2 sheets,
            ' the markers land in columns 3 and 5, and column 6 is left empty.
            For I = 1 To MaxSheetNum
                Dim IndexNo As Integer
                IndexNo = sArrayAll.GetLength(1)
                ReDim Preserve sArrayAll(MaxSheetNum - 1, IndexNo)
                sArrayAll(I - 1, IndexNo) = "補助線"
                ReDim Preserve sArrayAll(MaxSheetNum - 1, IndexNo + 1)
            Next

            With acadApp
                ' HIDDEN is certain to exist here because it was loaded at the start if it was
                ' missing.
                .ActiveDocument.ActiveLinetype = .ActiveDocument.Linetypes.Item("HIDDEN")
            End With

            ' HojosenFll lines are always drawn when guide lines are on.
            For I = 0 To UBound(HojosenFll)
                Dim wSX, wSY, wEX, wEY As Double
                wSX = HojosenFll(I).StPoint.ptX / dScale
                wSY = HojosenFll(I).StPoint.ptY / dScale * -1
                wEX = HojosenFll(I).EnPoint.ptX / dScale
                wEY = HojosenFll(I).EnPoint.ptY / dScale * -1
                ' The drawn line is offset by the picked point at Z 0, while the file keeps wSX to
                ' wEY unshifted.
                StartPoint(0) = wSX + returnPnt(0)
                StartPoint(1) = wSY + returnPnt(1)
                StartPoint(2) = 0
                EndPoint(0) = wEX + returnPnt(0)
                EndPoint(1) = wEY + returnPnt(1)
                EndPoint(2) = 0
                With acadApp.ActiveDocument.ModelSpace
                    .AddLine(StartPoint, EndPoint)
                End With

                For J = 1 To MaxSheetNum
                    Dim IndexNo As Integer
                    ' The last column is always the empty slot left by the previous growth, so
                    ' each line adds one column per sheet. Each sheet's copy lands in a different
                    ' column, and empty cells are skipped on writing.
                    IndexNo = sArrayAll.GetLength(1) - 1
                    sArrayAll(J - 1, IndexNo) = wSX & " " & wSY & " " & wEX & " " & wEY
                    ReDim Preserve sArrayAll(MaxSheetNum - 1, IndexNo + 1)
                Next
            Next

            ' HojosenPrt lines are added only when ZuwakuType is 1.
            If ZuwakuType = 1 Then

                For I = 0 To UBound(HojosenPrt)
                    Dim wSX, wSY, wEX, wEY As Double
                    wSX = HojosenPrt(I).StPoint.ptX / dScale
                    wSY = HojosenPrt(I).StPoint.ptY / dScale * -1
                    wEX = HojosenPrt(I).EnPoint.ptX / dScale
                    wEY = HojosenPrt(I).EnPoint.ptY / dScale * -1
                    StartPoint(0) = wSX + returnPnt(0)
                    StartPoint(1) = wSY + returnPnt(1)
                    StartPoint(2) = 0
                    EndPoint(0) = wEX + returnPnt(0)
                    EndPoint(1) = wEY + returnPnt(1)
                    EndPoint(2) = 0
                    With acadApp.ActiveDocument.ModelSpace
                        .AddLine(StartPoint, EndPoint)
                    End With
                    For J = 1 To MaxSheetNum
                        Dim IndexNo As Integer
                        IndexNo = sArrayAll.GetLength(1) - 1
                        sArrayAll(J - 1, IndexNo) = wSX & " " & wSY & " " & wEX & " " & wEY
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, IndexNo + 1)
                    Next
                Next

            End If

            If LayoutFlg Then
                ' HojosenVrt lines are added only with a layout, in the same way as above.
                For I = 0 To UBound(HojosenVrt)
                    Dim wSX, wSY, wEX, wEY As Double
                    wSX = HojosenVrt(I).StPoint.ptX / dScale
                    wSY = HojosenVrt(I).StPoint.ptY / dScale * -1
                    wEX = HojosenVrt(I).EnPoint.ptX / dScale
                    wEY = HojosenVrt(I).EnPoint.ptY / dScale * -1
                    StartPoint(0) = wSX + returnPnt(0)
                    StartPoint(1) = wSY + returnPnt(1)
                    StartPoint(2) = 0
                    EndPoint(0) = wEX + returnPnt(0)
                    EndPoint(1) = wEY + returnPnt(1)
                    EndPoint(2) = 0
                    With acadApp.ActiveDocument.ModelSpace
                        .AddLine(StartPoint, EndPoint)
                    End With


                    For J = 1 To MaxSheetNum
                        Dim IndexNo As Integer
                        IndexNo = sArrayAll.GetLength(1) - 1
                        sArrayAll(J - 1, IndexNo) = wSX & " " & wSY & " " & wEX & " " & wEY
                        ReDim Preserve sArrayAll(MaxSheetNum - 1, IndexNo + 1)
                    Next

                Next
            End If

            With acadApp
                ' The user's linetype is put back once all guide lines are drawn.
                .ActiveDocument.ActiveLinetype = oldLt
            End With

        End If

        'txtファイルに書き出し（配列を用いた出力の例）
        If LayoutFlg Then
            ' The buffer has room for 100001 lines and is trimmed to the used count before
            ' writing.
            Dim Linetxt(100000) As String
            Dim LinetxtCnt As Integer
            LinetxtCnt = 0

            For I As Integer = 0 To MaxSheetNum - 1
                ' Each sheet section opens with a header such as ###1 for the first sheet.
                Linetxt(LinetxtCnt) = "###" & (I + 1).ToString
                LinetxtCnt = LinetxtCnt + 1
                For K = 0 To sArrayAll.GetLength(1) - 1
                    ' Empty cells left by column staggering and by entries on other sheets are
                    ' skipped, so each row keeps only its own entries, in column order.
                    If sArrayAll(I, K) = "" Then
                        Continue For
                    End If


                    Linetxt(LinetxtCnt) = sArrayAll(I, K)
                    LinetxtCnt = LinetxtCnt + 1
                Next
            Next

            ReDim Preserve Linetxt(LinetxtCnt - 1)
            ' The whole file is replaced using Encoding.Default, at the path held in sFilePathAll.
            System.IO.File.WriteAllLines(sFilePathAll, Linetxt, Encoding.Default)
        End If
    End Sub

End Class
