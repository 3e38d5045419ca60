' Assembles text, table and guide-line entries from the Hairetsu data into output lines for one
' chosen sheet and, in layout mode, for every sheet. It first trims sArrayJ back to its leading
' lines and replaces the first "#" line with a "cn0" line. It then appends "ch" text lines, "lt"
' and "lc" pen lines, and guide-line segments. In between, it runs TableDraw1 and TableDraw2 once
' per table cell, after resizing LineX and LineY and setting dwidth and MmPerPnt for that table.
' In layout mode the per-sheet rows of sArrayAll are finally flattened under "###" headers.
Imports ClassLibraryThings
Partial Public Class TextWork
    '＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊_
    '　全頁データの文字一覧ソース
    '＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊
    '**********************************
    '       ＪＡＰ文字を表示
    '**********************************
    Public Sub TextOut()
        '**********************************
        '    変数の定義と初期化
        '**********************************
        ' TextOut rebuilds sArrayJ and writes it to sFilePathJ. When LayoutFlg is set it also
        ' fills sArrayAll, with one row per sheet, and writes it to sFilePathAll.
        Dim sMoji As String
        Dim tXstart As Double, tYstart As Double
        Dim dwidth As Double
        '******************************************
        '    行削除
        '******************************************
        Dim i As Integer, j As Integer
        Dim sheetno As Integer
        ' Drops the first element by shifting each entry down one place and shrinking the bound by
        ' one. With a single element the loop does not run and the array becomes empty.
        j = UBound(Hairetsu.sArrayJ) 'Arrayの列数
        For i = 0 To j - 1
            Hairetsu.sArrayJ(i) = Hairetsu.sArrayJ(i + 1)
        Next
        ReDim Preserve Hairetsu.sArrayJ(j - 1)
        Dim n As Integer, sDataStr As String
        Dim iPstnN As Integer
        iPstnN = 0
        ' Cuts the array so the first line beginning with "#" is the last one kept. If none is
        ' found, iPstnN stays 0 and only element 0 survives. Example: {"a","b","#x","c"} becomes
        ' {"b","#x","c"} after the shift and {"b","#x"} here.
        j = UBound(Hairetsu.sArrayJ)
        For i = 0 To j
            sDataStr = Hairetsu.sArrayJ(i)
            If Left(sDataStr, 1) = "#" Then
                iPstnN = i
                Exit For
            End If
        Next
        ReDim Preserve Hairetsu.sArrayJ(iPstnN)

        ' Both values are assigned before any TableDraw1 or TableDraw2 call below.
        sUpBmExtndPrp = 0.2
        sExtndPrp = 2.0
        ' The "cn0" line overwrites the last kept element, so the "#" line is replaced, giving
        ' {"b","cn0 ..."} in the example. Each append here writes at UBound and then grows the
        ' array by one, so sArrayJ always ends in an unfilled slot that the next append fills.
        j = UBound(Hairetsu.sArrayJ)
        Hairetsu.sArrayJ(j) = "cn0" & " " & Hairetsu.StrWidth & " " & Hairetsu.StrHeight & " " & Hairetsu.StrPitch & " " & Hairetsu.StrColor
        ReDim Preserve Hairetsu.sArrayJ(j + 1)

        If Hairetsu.LayoutFlg = True Then
            ' Row sheetno-1 holds sheet sheetno, since sheet numbers start at 1. The 10001 columns
            ' are only a starting size, because the ReDim in the per-sheet loop below resets the
            ' column bound.
            ReDim sArrayAll((Hairetsu.MaxSheetNum - 1), 10000) '全データの保持
            For i = 0 To UBound(Hairetsu.MakeEachText)
                ' Only texts on OutputShtNum reach sArrayJ. Coordinates are divided by dScale and
                ' Y is negated: ptX 200, ptY 100 and dScale 2 give "ch 100 -50 1 0 " followed by a
                ' double quote and the text.
                If Hairetsu.MakeEachText(i).SheetNum = Hairetsu.OutputShtNum Then
                    sMoji = Hairetsu.MakeEachText(i).Contains
                    tXstart = (Hairetsu.MakeEachText(i).Axis.ptX / Hairetsu.dScale)
                    tYstart = (Hairetsu.MakeEachText(i).Axis.ptY / Hairetsu.dScale) * (-1)
                    j = UBound(Hairetsu.sArrayJ)
                    Hairetsu.sArrayJ(j) = "ch" & " " & tXstart & " " & tYstart & " " & 1 & " " & 0 & " " & Chr(34) & sMoji
                    ReDim Preserve Hairetsu.sArrayJ(j + 1)
                End If
                ' Whatever OutputShtNum is, each text also goes to its own sheet's row, at the
                ' column equal to its index i. A SheetNum outside 1 to MaxSheetNum puts it in no
                ' row.
                For sheetno = 1 To Hairetsu.MaxSheetNum
                    If Hairetsu.MakeEachText(i).SheetNum = sheetno Then
                        sMoji = Hairetsu.MakeEachText(i).Contains
                        tXstart = (Hairetsu.MakeEachText(i).Axis.ptX / Hairetsu.dScale)
                        tYstart = (Hairetsu.MakeEachText(i).Axis.ptY / Hairetsu.dScale) * (-1)
                        ' This sets the column bound to i, so the first match shrinks the 10001
                        ' columns and later matches grow them, keeping cells filled for smaller
                        ' indices. If no text matches any sheet, the 10001 columns remain.
                        ' Unfilled cells stay Nothing and are skipped when the file is assembled.
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, i) '全データの保持


                        sArrayAll(sheetno - 1, i) = "ch" & " " & tXstart & " " & tYstart & " " & 1 & " " & 0 & " " & Chr(34) & sMoji

                    End If
                Next
            Next

            j = UBound(Hairetsu.sArrayJ)
            Hairetsu.sArrayJ(j) = "lt" & 1
            ReDim Preserve Hairetsu.sArrayJ(j + 1)


            ' n is the current column count, so each sheet's entry goes into a newly added column
            ' and the array then grows by one more. Example with 2 sheets and 5 columns: sheet 1's
            ' "lt1" lands in column 5 and sheet 2's in column 7. The other rows' cells in those
            ' columns stay empty and are dropped at output, so only the order within each row
            ' matters.
            For sheetno = 1 To Hairetsu.MaxSheetNum
                n = sArrayAll.GetLength(1)
                ReDim Preserve sArrayAll((Hairetsu.MaxSheetNum - 1), n)
                sArrayAll(sheetno - 1, n) = "lt" & 1
                ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, n + 1)
            Next

            j = UBound(Hairetsu.sArrayJ)
            Hairetsu.sArrayJ(j) = "lc" & Hairetsu.BscWght
            ReDim Preserve Hairetsu.sArrayJ(j + 1)
            For sheetno = 1 To Hairetsu.MaxSheetNum
                ' Here n is the last column, which the previous append left empty. Each sheet
                ' writes into it and then adds one more empty column.
                n = sArrayAll.GetLength(1) - 1
                sArrayAll(sheetno - 1, n) = "lc" & Hairetsu.BscWght
                ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, n + 1)
            Next


            '##########################################################
            '全データの結合の処理及び配列
            Dim sPstnNum As Integer
            Dim sRowTxt As String
            ' For each table, tables on OutputShtNum are drawn with sheet argument -1, and then
            ' the per-sheet loop draws the table again with its own sheet number. A PstnNum of -1
            ' or an empty RowTxtAll skips the table. Otherwise PstnNum indexes MakeEachText and
            ' must be in range.
            For i = 0 To UBound(Hairetsu.stTable)
                If Hairetsu.stTable(i).SheetNum = Hairetsu.OutputShtNum Then
                    sPstnNum = Hairetsu.stTable(i).PstnNum
                    sRowTxt = Hairetsu.stTable(i).RowTxtAll
                    If sPstnNum <> -1 And sRowTxt <> "" Then
                        Hairetsu.stTable(i).ClmnCnt = Hairetsu.MakeEachText(sPstnNum).ClmnCnt
                        ' LineX and LineY are reallocated without Preserve, with one slot per cell
                        ' of this table, before its TableDraw calls.
                        ReDim LineX(UBound(Hairetsu.stTable(i).stCell))
                        ReDim LineY(UBound(Hairetsu.stTable(i).stCell))
                        ' When the table's column count equals CollumnNum, dwidth is -1. Otherwise
                        ' it is the first column span over dScale: Column2 of 100 and 400 with
                        ' dScale 2 gives 150. MmPerPnt is 0.35 times sRaitio, doubled for two
                        ' columns, so sRaitio 1 gives 0.7 or 0.35. For a CollumnNum other than 2
                        ' or 4, neither value is reset and both keep what the previous table left.
                        If Hairetsu.stTable(i).ClmnCnt = Hairetsu.CollumnNum Then
                            dwidth = -1
                            If Hairetsu.CollumnNum = 2 Then
                                MmPerPnt = 0.35 * Hairetsu.sRaitio * 2
                            ElseIf Hairetsu.CollumnNum = 4 Then
                                MmPerPnt = 0.35 * Hairetsu.sRaitio
                            End If
                        Else
                            If Hairetsu.CollumnNum = 2 Then
                                dwidth = (Hairetsu.Column2(1) - Hairetsu.Column2(0)) / Hairetsu.dScale
                                MmPerPnt = 0.35 * Hairetsu.sRaitio * 2
                            ElseIf Hairetsu.CollumnNum = 4 Then
                                dwidth = (Hairetsu.Column4(1) - Hairetsu.Column4(0)) / Hairetsu.dScale
                                MmPerPnt = 0.35 * Hairetsu.sRaitio
                            End If
                        End If
                        ' All TableDraw1 calls for this table's cells finish before the first
                        ' TableDraw2 call.
                        For j = 0 To UBound(Hairetsu.stTable(i).stCell)
                            TableDraw1(sPstnNum, i, j, dwidth, -1)
                        Next
                        For j = 0 To UBound(Hairetsu.stTable(i).stCell)
                            TableDraw2(sPstnNum, i, j, dwidth, -1)
                        Next
                    End If

                End If
                ' This pass makes the same dwidth and MmPerPnt choice as the pass above, but
                ' passes sheetno instead of -1.
                For sheetno = 1 To Hairetsu.MaxSheetNum
                    If Hairetsu.stTable(i).SheetNum = sheetno Then
                        sPstnNum = Hairetsu.stTable(i).PstnNum
                        sRowTxt = Hairetsu.stTable(i).RowTxtAll
                        If (sPstnNum <> -1 And sRowTxt <> "") Then
                            Hairetsu.stTable(i).ClmnCnt = Hairetsu.MakeEachText(sPstnNum).ClmnCnt
                            ReDim LineX(UBound(Hairetsu.stTable(i).stCell))
                            ReDim LineY(UBound(Hairetsu.stTable(i).stCell))
                            If Hairetsu.stTable(i).ClmnCnt = Hairetsu.CollumnNum Then
                                dwidth = -1
                                If Hairetsu.CollumnNum = 2 Then
                                    MmPerPnt = 0.35 * Hairetsu.sRaitio * 2
                                ElseIf Hairetsu.CollumnNum = 4 Then
                                    MmPerPnt = 0.35 * Hairetsu.sRaitio
                                End If
                            Else
                                If Hairetsu.CollumnNum = 2 Then
                                    dwidth = (Hairetsu.Column2(1) - Hairetsu.Column2(0)) / Hairetsu.dScale
                                    MmPerPnt = 0.35 * Hairetsu.sRaitio * 2
                                ElseIf Hairetsu.CollumnNum = 4 Then
                                    dwidth = (Hairetsu.Column4(1) - Hairetsu.Column4(0)) / Hairetsu.dScale
                                    MmPerPnt = 0.35 * Hairetsu.sRaitio
                                End If
                            End If
                            For j = 0 To UBound(Hairetsu.stTable(i).stCell)
                                TableDraw1(sPstnNum, i, j, dwidth, sheetno)
                            Next
                            For j = 0 To UBound(Hairetsu.stTable(i).stCell)
                                TableDraw2(sPstnNum, i, j, dwidth, sheetno)
                            Next
                        End If
                    End If
                Next

            Next

            ' Tables whose column count equals CollumnNum are drawn again with dwidth -2 for the
            ' sheet after their own. A table on OutputShtNum - 1 is drawn with -1, and a table on
            ' sheet k with sheet number k + 1. Only PstnNum is checked here, not RowTxtAll.
            For i = 0 To UBound(Hairetsu.stTable)
                If Hairetsu.OutputShtNum > 1 Then
                    If Hairetsu.stTable(i).SheetNum = Hairetsu.OutputShtNum - 1 Then
                        sPstnNum = Hairetsu.stTable(i).PstnNum
                        If sPstnNum <> -1 Then
                            Hairetsu.stTable(i).ClmnCnt = Hairetsu.MakeEachText(sPstnNum).ClmnCnt
                            ReDim LineX(UBound(Hairetsu.stTable(i).stCell))
                            ReDim LineY(UBound(Hairetsu.stTable(i).stCell))
                            If Hairetsu.stTable(i).ClmnCnt = Hairetsu.CollumnNum Then
                                dwidth = -2
                                If Hairetsu.CollumnNum = 2 Then
                                    MmPerPnt = 0.35 * Hairetsu.sRaitio * 2
                                ElseIf Hairetsu.CollumnNum = 4 Then
                                    MmPerPnt = 0.35 * Hairetsu.sRaitio
                                End If
                                For j = 0 To UBound(Hairetsu.stTable(i).stCell)
                                    TableDraw1(sPstnNum, i, j, dwidth, -1)
                                Next
                                For j = 0 To UBound(Hairetsu.stTable(i).stCell)
                                    TableDraw2(sPstnNum, i, j, dwidth, -1)
                                Next
                            End If
                        End If
                    End If
                End If
                ' With a single sheet this loop is skipped, so no table is drawn a second time per
                ' sheet.
                If Hairetsu.MaxSheetNum > 1 Then
                    For sheetno = 2 To Hairetsu.MaxSheetNum
                        If Hairetsu.stTable(i).SheetNum = sheetno - 1 Then
                            sPstnNum = Hairetsu.stTable(i).PstnNum
                            If sPstnNum <> -1 Then
                                Hairetsu.stTable(i).ClmnCnt = Hairetsu.MakeEachText(sPstnNum).ClmnCnt
                                ReDim LineX(UBound(Hairetsu.stTable(i).stCell))
                                ReDim LineY(UBound(Hairetsu.stTable(i).stCell))
                                If Hairetsu.stTable(i).ClmnCnt = Hairetsu.CollumnNum Then
                                    dwidth = -2
                                    If Hairetsu.CollumnNum = 2 Then
                                        MmPerPnt = 0.35 * Hairetsu.sRaitio * 2
                                    ElseIf Hairetsu.CollumnNum = 4 Then
                                        MmPerPnt = 0.35 * Hairetsu.sRaitio
                                    End If
                                    For j = 0 To UBound(Hairetsu.stTable(i).stCell)
                                        TableDraw1(sPstnNum, i, j, dwidth, sheetno)
                                    Next
                                    For j = 0 To UBound(Hairetsu.stTable(i).stCell)
                                        TableDraw2(sPstnNum, i, j, dwidth, sheetno)
                                    Next

                                End If
                            End If
                        End If
                    Next
                End If
                '##########################################################
            Next
        Else '全データの結合しない場合
            ' Without layout, every text is written regardless of its sheet. sArrayAll only takes
            ' the guide lines below and is not written.
            ReDim sArrayAll(Hairetsu.MaxSheetNum - 1, 0)
            For i = 0 To UBound(Hairetsu.MakeEachText)
                sMoji = Hairetsu.MakeEachText(i).Contains
                tXstart = (Hairetsu.MakeEachText(i).Axis.ptX / Hairetsu.dScale)
                tYstart = (Hairetsu.MakeEachText(i).Axis.ptY / Hairetsu.dScale) * (-1)
                j = UBound(Hairetsu.sArrayJ)
                Hairetsu.sArrayJ(j) = "ch" & " " & tXstart & " " & tYstart & " " & 1 & " " & 0 & " " & Chr(34) & sMoji
                ReDim Preserve Hairetsu.sArrayJ(j + 1)
            Next
            j = UBound(Hairetsu.sArrayJ)
            Hairetsu.sArrayJ(j) = "lt" & 1
            ReDim Preserve Hairetsu.sArrayJ(j + 1)
            j = UBound(Hairetsu.sArrayJ)
            Hairetsu.sArrayJ(j) = "lc" & Hairetsu.BscWght
            ReDim Preserve Hairetsu.sArrayJ(j + 1)
            ' In this mode MmPerPnt is always the four-column value, ClmnCnt is not refreshed, and
            ' dwidth 0 is passed to both TableDraw1 and TableDraw2.
            MmPerPnt = 0.35 * Hairetsu.sRaitio
            '$$$$$$$$$$
            Dim sPstnNum As Integer
            Dim sRowTxt As String
            ' Tables are drawn whatever their SheetNum, always with sheet argument -1.
            For i = 0 To UBound(Hairetsu.stTable)
                sPstnNum = Hairetsu.stTable(i).PstnNum
                sRowTxt = Hairetsu.stTable(i).RowTxtAll
                If sPstnNum <> -1 And sRowTxt <> "" Then
                    ReDim LineX(UBound(Hairetsu.stTable(i).stCell))
                    ReDim LineY(UBound(Hairetsu.stTable(i).stCell))
                    For j = 0 To UBound(Hairetsu.stTable(i).stCell)
                        dwidth = 0
                        TableDraw1(sPstnNum, i, j, dwidth, -1)
                    Next
                    For j = 0 To UBound(Hairetsu.stTable(i).stCell)
                        TableDraw2(sPstnNum, i, j, dwidth, -1)
                    Next
                End If
            Next
            '$$$$$$$$$$
        End If
        ' Guide lines use pen "lt9" and "lc9". They go to sArrayJ and to every sheet row alike,
        ' with the same column-append pattern as the pen lines above.
        If Hairetsu.HojosenFlg = True Then
            j = UBound(Hairetsu.sArrayJ)
            Hairetsu.sArrayJ(j) = "lt" & 9
            ReDim Preserve Hairetsu.sArrayJ(j + 1)

            For sheetno = 1 To Hairetsu.MaxSheetNum
                n = sArrayAll.GetLength(1)
                ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, n)
                sArrayAll(sheetno - 1, n) = "lt" & 9
                ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, n + 1)
            Next

            j = UBound(Hairetsu.sArrayJ)
            Hairetsu.sArrayJ(j) = "lc" & 9
            ReDim Preserve Hairetsu.sArrayJ(j + 1)
            For sheetno = 1 To Hairetsu.MaxSheetNum
                n = sArrayAll.GetLength(1) - 1
                sArrayAll(sheetno - 1, n) = "lc" & 9
                ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, n + 1)
            Next
            ''''''枠図線
            For i = 0 To UBound(Hairetsu.HojosenFll)
                ' Each segment becomes "x1 y1 x2 y2" with the same scaling and Y negation as the
                ' texts. A start of (200, 100) and an end of (400, 100) at dScale 2 give "100 -50
                ' 200 -50". Segments from HojosenFll are written whenever guide lines are on.
                tXstart = (Hairetsu.HojosenFll(i).StPoint.ptX / Hairetsu.dScale)
                tYstart = (Hairetsu.HojosenFll(i).StPoint.ptY / Hairetsu.dScale) * (-1)
                Dim tXEn As Double, tYEn As Double
                tXEn = (Hairetsu.HojosenFll(i).EnPoint.ptX / Hairetsu.dScale)
                tYEn = (Hairetsu.HojosenFll(i).EnPoint.ptY / Hairetsu.dScale) * (-1)
                j = UBound(Hairetsu.sArrayJ)
                Hairetsu.sArrayJ(j) = "" & tXstart & " " & tYstart & " " & tXEn & " " & tYEn
                ReDim Preserve Hairetsu.sArrayJ(j + 1)
                For sheetno = 1 To Hairetsu.MaxSheetNum
                    n = sArrayAll.GetLength(1) - 1
                    sArrayAll(sheetno - 1, n) = "" & tXstart & " " & tYstart & " " & tXEn & " " & tYEn
                    ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, n + 1)
                Next
            Next
            ' HojosenPrt segments are added only when ZuwakuType is 1.
            If Hairetsu.ZuwakuType = 1 Then
                '罫線枠
                For i = 0 To UBound(Hairetsu.HojosenPrt)
                    tXstart = (Hairetsu.HojosenPrt(i).StPoint.ptX / Hairetsu.dScale)
                    tYstart = (Hairetsu.HojosenPrt(i).StPoint.ptY / Hairetsu.dScale) * (-1)
                    Dim tXEn As Double, tYEn As Double
                    tXEn = (Hairetsu.HojosenPrt(i).EnPoint.ptX / Hairetsu.dScale)
                    tYEn = (Hairetsu.HojosenPrt(i).EnPoint.ptY / Hairetsu.dScale) * (-1)
                    j = UBound(Hairetsu.sArrayJ)
                    Hairetsu.sArrayJ(j) = "" & tXstart & " " & tYstart & " " & tXEn & " " & tYEn
                    ReDim Preserve Hairetsu.sArrayJ(j + 1)
                    For sheetno = 1 To Hairetsu.MaxSheetNum
                        n = sArrayAll.GetLength(1) - 1
                        sArrayAll(sheetno - 1, n) = "" & tXstart & " " & tYstart & " " & tXEn & " " & tYEn
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, n + 1)
                    Next
                Next
            End If

            ' HojosenVrt segments are added only in layout mode, to sArrayJ as well as to every
            ' sheet row.
            If Hairetsu.LayoutFlg = True Then
                '縦線枠
                For i = 0 To UBound(Hairetsu.HojosenVrt)
                    tXstart = (Hairetsu.HojosenVrt(i).StPoint.ptX / Hairetsu.dScale)
                    tYstart = (Hairetsu.HojosenVrt(i).StPoint.ptY / Hairetsu.dScale) * (-1)
                    Dim tXEn As Double, tYEn As Double
                    tXEn = (Hairetsu.HojosenVrt(i).EnPoint.ptX / Hairetsu.dScale)
                    tYEn = (Hairetsu.HojosenVrt(i).EnPoint.ptY / Hairetsu.dScale) * (-1)
                    j = UBound(Hairetsu.sArrayJ)
                    Hairetsu.sArrayJ(j) = "" & tXstart & " " & tYstart & " " & tXEn & " " & tYEn
                    ReDim Preserve Hairetsu.sArrayJ(j + 1)
                    For sheetno = 1 To Hairetsu.MaxSheetNum
                        n = sArrayAll.GetLength(1) - 1
                        sArrayAll(sheetno - 1, n) = "" & tXstart & " " & tYstart & " " & tXEn & " " & tYEn
                        ReDim Preserve sArrayAll(Hairetsu.MaxSheetNum - 1, n + 1)
                    Next
                Next
            End If
        End If
        If Hairetsu.LayoutFlg = True Then
            ' sArrayw has a fixed 100001 slots. If the headers and non-empty cells together exceed
            ' that, the assignment throws IndexOutOfRangeException before either file is written.
            Dim sArrayw(100000) As String
            Dim p As Integer = 0
            For sheetno = 0 To Hairetsu.MaxSheetNum - 1
                ' Each sheet's block starts with "###" and its sheet number, e.g. "###1" with its
                ' lines, then "###2" with its lines. Cells are read in column order. Because
                ' Visual Basic treats Nothing as equal to "", unfilled cells are skipped.
                sArrayw(p) = "###" & (sheetno + 1).ToString
                p = p + 1
                For i = 0 To sArrayAll.GetLength(1) - 1
                    If sArrayAll(sheetno, i) <> "" Then
                        sArrayw(p) = sArrayAll(sheetno, i)
                        p = p + 1
                    End If
                Next
            Next

            ' Trims to the p lines actually filled, so no unused slots are written.
            ' Encoding.Default is the system's default encoding.
            ReDim Preserve sArrayw(p - 1)
            System.IO.File.WriteAllLines(Hairetsu.sFilePathAll, sArrayw, System.Text.Encoding.Default)
        End If
        ' sArrayJ is written in both modes, including its trailing unfilled slot, which
        ' WriteAllLines writes as an empty last line.
        System.IO.File.WriteAllLines(Hairetsu.sFilePathJ, Hairetsu.sArrayJ, System.Text.Encoding.Default)

    End Sub
End Class
