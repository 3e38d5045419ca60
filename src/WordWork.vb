' Reads the active document of a running Word instance: each table is turned into a grid model,
' then the rendered page lines are turned into a flat list. For each table, cell right edges
' become grid columns (Ptch), merged cells become stCell entries with spans and paragraphs, and
' row heights in text lines become Hrate and RowNum. The page lines are then reversed,
' de-duplicated and restored to document order. Runs of table lines are joined into "%" entries
' that are matched to tables by their leading text. Each matched table reserves RowNum slots in
' GetEachText, and its first slot is stored in PstnNum.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Public Class WordWork

    ''' <summary>
    ''' Expects Word to be running with a document open. It fills stTable, MaxPtch, TableCnt and
    ''' GetEachText, and sets CndMode_Word on failure; none of these is declared in this method.
    ''' </summary>
    Sub GetWord()

        ' Every runtime error is skipped and execution continues with the next statement. The
        ' width reads below depend on this: a failed Cell(...).Width read leaves w at its preset
        ' -1.
        On Error Resume Next

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim n As Integer
        Dim o As Integer
        Dim p As Integer
        Dim q As Integer


        Dim size1 As Integer
        Dim size2 As Integer
        Dim v As Integer
        Dim w As Double
        Dim x As Integer
        Dim s() As String

        Dim LineStartno As Integer
        Dim LineCnt As Integer
        Dim tmp_id As Integer
        Dim RowMin As Integer

        Dim Near_x As Integer
        Dim Near_y As Integer

        Dim TmpSt As String


        Dim myApp As Word.Application = Nothing
        Dim myDoc As Word.Document = Nothing
        Dim myPage As Word.Page
        Dim myFR As Word.Rectangle
        Dim myLn As Word.Line
        Dim myTbl As Word.Table
        Dim Tbl_c As Integer
        Dim Tbl_r As Integer
        Dim Tbl_rs As Integer
        Dim Tbl_cs As Integer
        Dim Tbl_ce As Integer
        Dim Tbl_cinfo(,) As String
        Dim Tbl_y(,) As Double
        Dim Tbl_Linecnt(,) As String
        Dim Tbl_colcnt As Integer
        Dim ColList As New List(Of Integer)
        Dim Tbl_Col() As Integer
        Dim CellSt As String
        Dim Tbl_cellist() As String
        Dim Tbl_RowLinecnt() As Integer
        Dim Tbl_Hensyu(,) As String
        Dim Tbl_Hensyu_i As String
        Dim Tbl_list As New List(Of String)
        Dim Tbl_c1 As Integer
        Dim Tbl_c_cnt As Integer
        Dim Tbl_r_cnt As Integer
        Dim Tbl_cs_cnt As Integer
        Dim ColMin As Integer
        Dim intTemp As Integer
        Dim FlgOut As Integer
        Dim str As String
        Dim AllRowCnt As Integer
        Dim TmpBai As Integer
        Dim TblDone As New List(Of Integer)
        Dim ChkList As New List(Of Integer)
        Dim LastPageNumbers As Integer
        Dim HeightBox() As String
        Dim TmpEachText() As String
        Dim TableNo As Integer

        ' GetObject with an empty path attaches to the Word instance that is already running
        ' rather than starting one, so the document read is whichever one is active there.
        myApp = CType(GetObject(, "Word.Application"), Word.Application)
        myDoc = myApp.ActiveDocument
        myApp.Visible = True
        myApp.Activate()

        Dim LineNotMinCnt As Integer = 80

        ' stTable gets indices 0 to 1000 up front and is trimmed to the real table count after the
        ' loop.
        ReDim stTable(1000)

        i = 0
        AllRowCnt = 0
        MaxPtch = 0

        With myDoc

            For Each myTbl In .Tables

                Tbl_r = myTbl.Rows.Count
                Tbl_c = myTbl.Columns.Count

                ' Arrays are sized rows+1 by columns+1 so that Word's 1-based row and column
                ' numbers index them directly. Tbl_y holds each cell's right edge as the running
                ' sum of widths along its row, and Tbl_Linecnt holds its paragraph count.
                ReDim Tbl_cinfo(Tbl_r, Tbl_c)
                ReDim Tbl_y(Tbl_r, Tbl_c)
                ReDim Tbl_Linecnt(Tbl_r, Tbl_c)

                For Tbl_rs = 1 To Tbl_r
                    ' Tbl_colcnt serves here as a per-row stop flag: once it is set to 1, the
                    ' remaining cells of the row are not read.
                    Tbl_colcnt = 0
                    For Tbl_cs = 1 To Tbl_c

                        If Tbl_colcnt = 0 Then

                            ' The preset -1 survives only when reading the width fails, which
                            ' marks a cell that Cell() cannot return for this row and column.
                            w = -1
                            w = myTbl.Cell(Tbl_rs, Tbl_cs).Width

                            Tbl_cinfo(Tbl_rs, Tbl_cs) = ""

                            Tbl_ce = 1

                            ' A missing cell takes its edge from the row above. In row 1 it keeps
                            ' the previous edge. In column 1 it copies the first edge above.
                            ' Otherwise MatchAbove/ScanAbove scan the row above for the edge
                            ' matching this row's previous edge (within 0.1) and take the next
                            ' edge there, or that same edge when it is the last column.
                            If w = -1 Then

                                If Tbl_rs = 1 Then

                                    Tbl_y(Tbl_rs, Tbl_cs) = Tbl_y(Tbl_rs, Tbl_cs - 1)

                                Else

                                    If Tbl_cs = 1 Then

                                        ' An edge above 9000000 is not copied; instead this row
                                        ' stops reading at this cell.
                                        If Tbl_y(Tbl_rs - 1, 1) > 9000000 Then
                                            Tbl_colcnt = 1
                                            GoTo ReadCellText
                                        Else
                                            Tbl_y(Tbl_rs, Tbl_cs) = Tbl_y(Tbl_rs - 1, 1)
                                            GoTo ReadCellText
                                        End If

                                    Else

                                        GoTo ScanAbove

                                    End If

MatchAbove:

                                    If Math.Abs((Tbl_y(Tbl_rs, Tbl_cs - 1) - Tbl_y(Tbl_rs - 1, Tbl_ce))) < 0.1 Then

                                        If Tbl_ce = Tbl_c Then

                                            ' As in the first-column case, an edge above 9000000
                                            ' is replaced by 0 and ends the reading of this row.
                                            If Tbl_y(Tbl_rs - 1, Tbl_ce) > 9000000 Then
                                                Tbl_y(Tbl_rs, Tbl_cs) = 0
                                                Tbl_colcnt = 1
                                                GoTo ReadCellText
                                            Else
                                                Tbl_y(Tbl_rs, Tbl_cs) = Tbl_y(Tbl_rs - 1, Tbl_ce)
                                                GoTo ReadCellText
                                            End If

                                        Else

                                            If Tbl_y(Tbl_rs - 1, Tbl_ce + 1) > 9000000 Then
                                                Tbl_y(Tbl_rs, Tbl_cs) = 0
                                                Tbl_colcnt = 1
                                                GoTo ReadCellText
                                            Else
                                                Tbl_y(Tbl_rs, Tbl_cs) = Tbl_y(Tbl_rs - 1, Tbl_ce + 1)
                                                GoTo ReadCellText
                                            End If

                                        End If

                                    End If

                                    ' After a mismatch the scan moves one edge to the right. If no
                                    ' edge above matches, Tbl_y keeps its default 0 and the cell
                                    ' text is still read.
                                    Tbl_ce = Tbl_ce + 1

ScanAbove:

                                    If Tbl_ce <= Tbl_c Then
                                        GoTo MatchAbove
                                    End If

                                End If

                            ElseIf w = 9999999 Then
                                ' A width of 9999999 gets edge 0, shows a merge warning naming
                                ' table i+1 and the row, and stops reading the rest of the row.
                                Tbl_y(Tbl_rs, Tbl_cs) = 0
                                MessageBox.Show("セルの結合に問題があります。" & _
                                "表No." & i + 1 & ", 行No." & Tbl_rs & vbCrLf & _
                                "セルの結合が複雑な場合は、セル幅を変えないで作成すると解決する場合があります。", _
                                 "注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Tbl_colcnt = 1
                            Else
                                If Tbl_cs = 1 Then
                                    ' Example: widths 50, 30 and 20 give edges 50, 80 and 100.
                                    Tbl_y(Tbl_rs, Tbl_cs) = w
                                Else
                                    Tbl_y(Tbl_rs, Tbl_cs) = Tbl_y(Tbl_rs, Tbl_cs - 1) + w
                                End If
                            End If

ReadCellText:

                            Tbl_cinfo(Tbl_rs, Tbl_cs) = myTbl.Cell(Tbl_rs, Tbl_cs).Range.Text

                            ' Word cell text ends with a carriage return and Chr(7), so splitting
                            ' on vbCr leaves a last piece that is only Chr(7); counting the other
                            ' pieces gives the paragraph count. Example: "ab", vbCr, "cd", vbCr,
                            ' Chr(7) gives 2.
                            Tbl_cellist = Split(Tbl_cinfo(Tbl_rs, Tbl_cs), vbCr)
                            q = 0

                            For Each CellSt In Tbl_cellist
                                If CellSt = Chr(7) Then
                                Else
                                    q = q + 1
                                End If
                            Next

                            Tbl_Linecnt(Tbl_rs, Tbl_cs) = CStr(q)

                        End If

                        ' RowTxtAll gathers the table's text cell by cell with the markers and
                        ' returns removed; it is later matched against the page lines to locate
                        ' the table.
                        stTable(i).RowTxtAll = stTable(i).RowTxtAll & _
                            Tbl_cinfo(Tbl_rs, Tbl_cs).Replace(Chr(7), "").Replace(vbCr, "")

                    Next
                Next

                ColList.Clear()

                For Tbl_rs = 1 To Tbl_r
                    For Tbl_cs = 1 To Tbl_c
                        ' Edges are rounded to Integer, and an edge is kept only if no kept edge
                        ' lies within 1 of it. Example: 100.2 and 100.9 become 100 and 101, and
                        ' 101 is dropped.
                        intTemp = Tbl_y(Tbl_rs, Tbl_cs)
                        If ColList.Contains(intTemp) Or ColList.Contains(intTemp - 1) Or ColList.Contains(intTemp + 1) Then
                        Else
                            ColList.Add(intTemp)
                        End If
                    Next
                Next

                ' Tbl_colcnt is reused from here on as the number of distinct edges, which is the
                ' number of grid columns.
                Tbl_colcnt = ColList.Count

                ReDim Tbl_Col(Tbl_colcnt)

                ' Tbl_RowLinecnt holds each row's height in text lines, with index 0 for row 1;
                ' Hrate gets one extra slot for the total.
                ReDim Tbl_RowLinecnt(Tbl_r - 1)

                ReDim stTable(i).Ptch(Tbl_colcnt)

                ReDim stTable(i).Hrate(Tbl_r)

                ' Repeatedly takes the smallest remaining edge, so Tbl_Col ends sorted ascending.
                ' Ptch gets 0 followed by every edge: edges 50, 80, 100 give Ptch = 0, 50, 80, 100.
                For Tbl_rs = 0 To Tbl_colcnt - 1
                    ColMin = 1000000
                    For Each n In ColList
                        If n < ColMin Then
                            ColMin = n
                        End If
                    Next
                    Tbl_Col(Tbl_rs) = ColMin
                    ColList.Remove(ColMin)
                    If Tbl_rs = 0 Then
                        stTable(i).Ptch(Tbl_rs) = 0
                    Else
                        stTable(i).Ptch(Tbl_rs) = Tbl_Col(Tbl_rs - 1)
                    End If
                Next

                stTable(i).Ptch(Tbl_colcnt) = Tbl_Col(Tbl_colcnt - 1)

                ' MaxPtch keeps the largest right edge over all tables read so far; it was reset
                ' to 0 before the loop.
                If stTable(i).Ptch(Tbl_colcnt) > MaxPtch Then
                    MaxPtch = stTable(i).Ptch(Tbl_colcnt)
                End If

                ' Tbl_Hensyu maps each grid slot (row, column) to the "row-column" label of the
                ' Word cell that covers it.
                ReDim Tbl_Hensyu(Tbl_r, Tbl_colcnt)

                For Tbl_rs = 1 To Tbl_r

                    v = 0
                    Tbl_c1 = 0
                    Tbl_RowLinecnt(Tbl_rs - 1) = 1

                    For Tbl_cs = 1 To Tbl_c

                        w = -1
                        w = myTbl.Cell(Tbl_rs, Tbl_cs).Width

                        v = Tbl_y(Tbl_rs, Tbl_cs)
                        x = 0

                        If w = -1 Then

                            v = Tbl_y(Tbl_rs, Tbl_cs)

                            ' A cell whose width read fails only moves Tbl_c1 to its edge column.
                            ' Its slots keep the label written from a row above, which is how
                            ' vertically merged cells extend downward.
                            For Tbl_c_cnt = 0 To Tbl_colcnt
                                If Math.Abs(v - Tbl_Col(Tbl_c_cnt)) <= 1 Then
                                    Tbl_c1 = Tbl_c_cnt + 1
                                    Exit For
                                End If
                            Next

                        Else

                            For Tbl_c_cnt = 0 To Tbl_colcnt
                                If Math.Abs(v - Tbl_Col(Tbl_c_cnt)) <= 1 Then
                                    x = Tbl_c_cnt + 1
                                    Exit For
                                End If
                            Next

                            ' Each present cell labels grid columns Tbl_c1+1 through x in its own
                            ' row and in every row below; lower rows then overwrite those labels
                            ' with their own cells. Example: with edges 50 and 100, if row 2 has
                            ' only its first cell, column 2 of row 2 keeps "1-2".
                            For p = Tbl_rs To Tbl_r
                                For o = Tbl_c1 + 1 To x
                                    Tbl_Hensyu(p, o) = Tbl_rs & "-" & Tbl_cs
                                Next
                            Next

                            Tbl_c1 = x

                        End If

                    Next

                Next

                ' stCell gets room for one entry per grid slot and is trimmed after the scan to
                ' the v cells actually found.
                ReDim stTable(i).stCell((Tbl_r * Tbl_colcnt))

                v = 0
                Tbl_list.Clear()
                ' Tbl_c_cnt tracks the largest paragraph count of any cell, which bounds the
                ' line-growing passes below.
                Tbl_c_cnt = 0

                For Tbl_rs = 1 To Tbl_r

                    For Tbl_cs = 1 To Tbl_colcnt

                        TmpSt = Tbl_rs.ToString & "-" & Tbl_cs.ToString

                        ' Slots listed in Tbl_list are already covered by a merged cell handled
                        ' earlier, so each Word cell yields only one stCell.
                        If Tbl_list.Contains(TmpSt) = True Then
                        Else

                            Tbl_Hensyu_i = Tbl_Hensyu(Tbl_rs, Tbl_cs)

                            ' Parses a label such as "3-2" into Near_y 3 and Near_x 2, the source
                            ' cell's Word row and column.
                            Near_y = CInt(Microsoft.VisualBasic.Left(Tbl_Hensyu_i, Tbl_Hensyu_i.IndexOf("-")))
                            Near_x = CInt(Microsoft.VisualBasic.Right(Tbl_Hensyu_i, Tbl_Hensyu_i.Length - Tbl_Hensyu_i.IndexOf("-") - 1))

                            size1 = CInt(Tbl_Linecnt(Near_y, Near_x))

                            If size1 > Tbl_c_cnt Then
                                Tbl_c_cnt = size1
                            End If

                            ReDim stTable(i).stCell(v).Text(size1 - 1)

                            s = Split(Tbl_cinfo(Near_y, Near_x), vbCr)

                            stTable(i).stCell(v).Algnmnt = myTbl.Cell(Near_y, Near_x).VerticalAlignment

                            j = 0
                            For Each CellSt In s
                                If CellSt = Chr(7) Then
                                Else
                                    stTable(i).stCell(v).Text(j) = CellSt
                                    j = j + 1
                                End If
                            Next

                            ' The span counts the slots with the same label to the right in this
                            ' row and below in this column. Example: label "1-2" in rows 1 and 2
                            ' of column 2 gives Tbl_r_cnt 2, StEdg (2,1) and EnEdg (2,2).
                            Tbl_cs_cnt = 0
                            Tbl_r_cnt = 0
                            For o = Tbl_cs To Tbl_colcnt
                                If Tbl_Hensyu_i = Tbl_Hensyu(Tbl_rs, o) Then
                                    Tbl_cs_cnt = Tbl_cs_cnt + 1
                                End If
                            Next
                            For p = Tbl_rs To Tbl_r
                                If Tbl_Hensyu_i = Tbl_Hensyu(p, Tbl_cs) Then
                                    Tbl_r_cnt = Tbl_r_cnt + 1
                                End If
                            Next

                            For p = Tbl_rs To Tbl_rs + Tbl_r_cnt - 1
                                For o = Tbl_cs To Tbl_cs + Tbl_cs_cnt - 1
                                    Tbl_list.Add(p.ToString & "-" & o.ToString)
                                Next
                            Next

                            ' Edges are 1-based grid coordinates, with X as column and Y as row,
                            ' and both ends are inclusive.
                            stTable(i).stCell(v).stHome.StEdg.X = Tbl_cs
                            stTable(i).stCell(v).stHome.StEdg.Y = Tbl_rs
                            stTable(i).stCell(v).stHome.EnEdg.X = Tbl_cs + Tbl_cs_cnt - 1
                            stTable(i).stCell(v).stHome.EnEdg.Y = Tbl_rs + Tbl_r_cnt - 1

                            v = v + 1

                        End If

                    Next

                Next


                ReDim Preserve stTable(i).stCell(v - 1)

                ' Rows start one line high and grow one line at a time until each cell's paragraph
                ' count fits in the summed heights of the rows it spans. size1 is the span being
                ' fixed: only cells spanning exactly size1 rows get a line, added to their last
                ' row, so single-row cells settle before merged ones. Once all cells fit, control
                ' jumps to ExitWhile1.
                FlgOut = 1

                size1 = 1

                While FlgOut = 1 And size1 < 100

                    For k = 0 To Tbl_c_cnt

                        tmp_id = 1

                        Do

                            If tmp_id > size1 Then
                                Exit Do
                            End If

                            FlgOut = 0

                            For j = 0 To v - 1
                                size2 = UBound(stTable(i).stCell(j).Text) + 1
                                LineCnt = stTable(i).stCell(j).stHome.EnEdg.Y - stTable(i).stCell(j).stHome.StEdg.Y + 1
                                LineStartno = stTable(i).stCell(j).stHome.StEdg.Y
                                RowMin = 0
                                For m = 1 To LineCnt
                                    RowMin = RowMin + Tbl_RowLinecnt(LineStartno - 1 + m - 1)
                                Next

                                If RowMin < size2 Then
                                    FlgOut = 1
                                End If

                            Next

                            If FlgOut = 1 Then

                                For j = 0 To v - 1

                                    LineCnt = stTable(i).stCell(j).stHome.EnEdg.Y - stTable(i).stCell(j).stHome.StEdg.Y + 1

                                    If LineCnt = size1 Then

                                        LineStartno = stTable(i).stCell(j).stHome.StEdg.Y
                                        size2 = UBound(stTable(i).stCell(j).Text) + 1

                                        RowMin = 0
                                        For m = 1 To LineCnt
                                            RowMin = RowMin + Tbl_RowLinecnt(LineStartno - 1 + m - 1)
                                        Next

                                        If RowMin < size2 Then
                                            m = size1
                                            ' Setting m to size1 points at the last row of the
                                            ' span. Example: a cell over rows 1-2 with 3
                                            ' paragraphs, both rows at 1 line, raises row 2 to 2
                                            ' lines, so the sum becomes 3.
                                            Tbl_RowLinecnt(LineStartno - 1 + m - 1) += 1
                                        End If

                                    End If
                                Next

                                tmp_id = tmp_id + 1

                            Else
                                GoTo ExitWhile1
                            End If

                        Loop While tmp_id <= 100

                    Next

                    size1 = size1 + 1

                End While

ExitWhile1:

                ' Hrate(j) is the line offset at which row j+1 starts, and the final entry is the
                ' total. Example: row heights 1, 3 and 2 give Hrate 0, 1, 4, 6 and RowNum 6.
                size1 = 0
                For j = 0 To UBound(Tbl_RowLinecnt, 1)
                    size1 = size1 + Tbl_RowLinecnt(j)
                    If j = 0 Then
                        stTable(i).Hrate(0) = 0
                    Else
                        stTable(i).Hrate(j) = stTable(i).Hrate(j - 1) + Tbl_RowLinecnt(j - 1)
                    End If
                Next

                stTable(i).Hrate(UBound(Tbl_RowLinecnt) + 1) = stTable(i).Hrate(UBound(Tbl_RowLinecnt)) + Tbl_RowLinecnt(UBound(Tbl_RowLinecnt))

                stTable(i).RowNum = size1
                ' AllRowCnt sums the line counts of all tables and later sizes GetEachText.
                AllRowCnt = AllRowCnt + size1

                i = i + 1

                If i > 999 Then
                    MessageBox.Show("入力できる表は1000までです。", "エラー", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                ' TableCnt follows i, so it ends as the number of tables read.
                TableCnt = i

            Next

        End With

        ReDim Preserve stTable(i - 1)

        k = 0

        ' Collects the text of each line in each page's text rectangles, page by page, into
        ' HeightBox in reading order.
        With myApp.ActiveWindow
            LastPageNumbers = .ActivePane.Pages.Count()
            ' Capacity starts at 80 lines per page and grows when the pages hold more.
            ReDim HeightBox(LastPageNumbers * LineNotMinCnt)
            For Each myPage In .ActivePane.Pages
                For Each myFR In myPage.Rectangles
                    If myFR.RectangleType = Word.WdRectangleType.wdTextRectangle Then
                        For Each myLn In myFR.Lines
                            If k > UBound(HeightBox) Then ReDim Preserve HeightBox(k + LineNotMinCnt)
                            HeightBox(k) = myLn.Range.Text
                            k = k + 1
                        Next
                    End If
                Next
            Next
        End With

        ReDim Preserve HeightBox(k - 1)

        ' If no line was read, or only one empty line, reading is abandoned: CndMode_Word becomes
        ' -1 and the application exits.
        If k = 0 Or (k = 1 And HeightBox(0) = "") Then
            MessageBox.Show("データの読み込みに失敗しました。" + vbCrLf + _
                       "Wordが開かれているか確認して下さい。処理を中止します。", "エラー", _
                       MessageBoxButtons.OK, MessageBoxIcon.Warning)
            CndMode_Word = -1
            Application.Exit()
            Exit Sub
        End If

        Dim GetAllData(UBound(HeightBox)) As String
        Dim GetEachData(UBound(HeightBox)) As String

        ReDim GetEachText(UBound(HeightBox))

        k = 0

        ' GetAllData holds the page lines in reverse order.
        For i = 0 To UBound(HeightBox)
            GetAllData(i) = HeightBox(UBound(HeightBox) - k)
            k = k + 1
        Next

        k = 1
        GetEachData(0) = GetAllData(0)

        ' While only the first reversed line has been kept (k = 1), later lines equal to both it
        ' and the line before are skipped, which drops repeats of the document's last line.
        ' Example: reversed x, x, x, y gives x, y.
        For i = 1 To UBound(GetAllData)
            If ((k = 1 AndAlso GetAllData(0) = GetAllData(i)) And (GetAllData(i - 1) = GetAllData(i))) Then
            Else
                GetEachData(k) = GetAllData(i)
                k = k + 1
            End If
        Next

        ReDim Preserve GetEachData(k - 1)

        Dim rlt(UBound(GetEachData)) As String

        ReDim TmpEachText(UBound(GetEachData) + AllRowCnt + 10)
        ReDim GetEachText(UBound(GetEachData) + AllRowCnt + 10)

        k = 0

        ' Reverses back to document order. At i = 0 the check reads the document's first line,
        ' which is dropped when empty.
        For i = 0 To UBound(GetEachData)

            If (i = 0 And GetEachData(UBound(GetEachData) - k) = "") Then
            Else
                rlt(k) = GetEachData(UBound(GetEachData) - i)
                k = k + 1
            End If

        Next
        ReDim Preserve rlt(k - 1)

        k = 0
        ChkList.Clear()

        TmpEachText(0) = rlt(0).Replace(Chr(7), "").Replace(vbCr, "")

        ' Lines with more than one carriage return are treated as table lines. Each run of
        ' consecutive such lines is joined into one "%" entry, with the markers and returns
        ' removed. Example: A, two table lines, B gives A, one "%" entry, B. Entries built from
        ' two or more lines go into ChkList until a table claims them.
        For i = 1 To UBound(rlt)

            If (rlt(i).Where(Function(c As Char) (c = ControlChars.Cr)).Count() > 1) And rlt(i - 1).Where(Function(c As Char) (c = ControlChars.Cr)).Count() > 1 Then
                If i = 1 Then
                    TmpEachText(k) = "%" & TmpEachText(k) & rlt(i).Replace(Chr(7), "").Replace(vbCr, "")
                Else
                    TmpEachText(k) = TmpEachText(k) & rlt(i).Replace(Chr(7), "").Replace(vbCr, "")
                End If
                If ChkList.Contains(k) = False Then
                    ChkList.Add(k)
                End If
            Else
                If rlt(i).Where(Function(c As Char) (c = ControlChars.Cr)).Count() > 1 Then
                    k = k + 1
                    TmpEachText(k) = "%" & rlt(i).Replace(Chr(7), "").Replace(vbCr, "")
                Else
                    k = k + 1
                    TmpEachText(k) = rlt(i).Replace(Chr(7), "").Replace(vbCr, "")
                End If
            End If

        Next

        ReDim Preserve TmpEachText(k)

        Dim PosCheck As String
        Dim TmpSt2 As String
        Dim j2 As Integer

        TblDone.Clear()

        ' Each table with text is matched against the "%" entries by its first 20 characters, then
        ' 10, then 3, and only a table not yet in TblDone can match. A 20- or 10-character match
        ' replaces the entry with "NGNGNGNG", the table index, "-" and RowNum. A 3-character match
        ' only marks the table done, and any match removes the entry from ChkList.
        For j2 = 0 To UBound(stTable)

            If stTable(j2).RowTxtAll = "" Then

                MessageBox.Show("テキストが未入力の表があります。" + vbCrLf + _
                            "表にテキストが無い場合は正しく読み込むことができません。", "エラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                stTable(j2).PstnNum = -1

            Else

                For j = 0 To UBound(TmpEachText)

                    PosCheck = "^%"

                    TmpSt2 = "%" & Microsoft.VisualBasic.Left(stTable(j2).RowTxtAll, 20)
                    TmpSt = "%" & Microsoft.VisualBasic.Left(stTable(j2).RowTxtAll, 10)
                    str = "%" & Microsoft.VisualBasic.Left(stTable(j2).RowTxtAll, 3)

                    If (System.Text.RegularExpressions.Regex.IsMatch(TmpEachText(j), PosCheck) = True) And (Microsoft.VisualBasic.Left(TmpEachText(j), 21) = TmpSt2) _
                        And Not TblDone.Contains(j2) Then
                        TmpEachText(j) = "NGNGNGNG" & j2.ToString & "-" & stTable(j2).RowNum
                        TblDone.Add(j2)
                        If ChkList.Contains(j) Then
                            ChkList.Remove(j)
                            Exit For
                        Else
                            Exit For
                        End If
                    Else
                        If (System.Text.RegularExpressions.Regex.IsMatch(TmpEachText(j), PosCheck) = True) And (Microsoft.VisualBasic.Left(TmpEachText(j), 11) = TmpSt) _
                        And Not TblDone.Contains(j2) Then
                            TmpEachText(j) = "NGNGNGNG" & j2.ToString & "-" & stTable(j2).RowNum
                            TblDone.Add(j2)
                            If ChkList.Contains(j) Then
                                ChkList.Remove(j)
                            End If
                        Else
                            If (System.Text.RegularExpressions.Regex.IsMatch(TmpEachText(j), PosCheck) = True) And (Microsoft.VisualBasic.Left(TmpEachText(j), 4) = str) _
                            And Not TblDone.Contains(j2) Then
                                TblDone.Add(j2)
                                If ChkList.Contains(j) Then
                                    ChkList.Remove(j)
                                End If
                            End If
                        End If
                    End If

                Next

                ' PstnNum starts at -1 for every table and is set only when the table's marker is
                ' found in the final pass.
                stTable(j2).PstnNum = -1

            End If

        Next

        ' Builds GetEachText. Entries still in ChkList were never claimed by a table; each becomes
        ' "Table ERROR" and shows a warning.
        k = 0

        For j = 0 To UBound(TmpEachText)
            If ChkList.Contains(j) Then
                GetEachText(k) = "Table ERROR"
                MessageBox.Show("表が正しく読み込めているか確認が必要です。" + vbCrLf + _
                            "表のプロパティで「文字列の折り返し」と「各ページでタイトル行を表示する」は必ずオフにして下さい。" + vbCrLf + _
                            "また表がヘッダーフッターをまたがる場合は注意が必要です。（「初めにお読み下さい」の末尾を参照して下さい。）" + vbCrLf + _
                            "「Table ERROR」と表示されいる部分を確認してください。", "注意", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                k = k + 1
            Else
                GetEachText(k) = TmpEachText(j)
                ' The marker has "-" at index 9, 10 or 11 for table indices of one to three
                ' digits, and k then skips RowNum slots to leave room for the table's lines.
                ' Example: marker "NGNGNGNG2-6" at slot 5 reserves slots 5 to 10, and the next
                ' entry goes to 11.
                If TmpEachText(j).IndexOf("N") = 0 And TmpEachText(j).IndexOf("G") = 1 And _
                    (TmpEachText(j).IndexOf("-") = 9 Or TmpEachText(j).IndexOf("-") = 10 Or TmpEachText(j).IndexOf("-") = 11) Then
                    TmpBai = CInt(Microsoft.VisualBasic.Right(TmpEachText(j), TmpEachText(j).Length - TmpEachText(j).IndexOf("-") - 1))
                    k = k + TmpBai
                Else
                    ' A non-empty entry equal to the next one does not advance k, so the next
                    ' entry overwrites it and the pair collapses. The check is not made for the
                    ' last two entries.
                    If j < UBound(TmpEachText) - 1 Then
                        If (TmpEachText(j) <> "") And (TmpEachText(j) = TmpEachText(j + 1)) Then
                        Else
                            k = k + 1
                        End If
                    Else
                        k = k + 1
                    End If
                End If

            End If
        Next

        ReDim Preserve GetEachText(k - 1)

        Dim cnt2 As Integer
        cnt2 = 0

        ' Warns once, through cnt2, about a non-empty line equal to the one before it, checking
        ' only lines past index 2.
        For j = 0 To k - 1

            If GetEachText(j) = "" Then
                Continue For
            End If

            If j > 2 Then
                If cnt2 = 0 And GetEachText(j) <> "" And GetEachText(j - 1) = GetEachText(j) Then
                    MessageBox.Show("「" & GetEachText(j) & "」" & vbCrLf + _
                                    "同一文字列が複数行繰り返されている行があります。" & vbCrLf & _
                                    "意図しない文字列の場合は、印刷レイアウトから" & vbCrLf & _
                                    "閲覧モードに切り替えると是正される場合があります。", "注意", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cnt2 = 1
                End If
            End If

            If GetEachText(j).IndexOf("N") = 0 And GetEachText(j).IndexOf("G") = 1 And _
                (GetEachText(j).IndexOf("-") = 9 Or GetEachText(j).IndexOf("-") = 10 Or GetEachText(j).IndexOf("-") = 11) Then
                ' Takes the text before "-" and drops its first 8 characters, which leaves the
                ' table index. That table's PstnNum becomes this slot, and the marker is blanked.
                TableNo = CInt(Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(GetEachText(j), GetEachText(j).IndexOf("-")), Microsoft.VisualBasic.Left(GetEachText(j), GetEachText(j).IndexOf("-")).Length - 8))
                stTable(TableNo).PstnNum = j
                GetEachText(j) = ""
            End If

        Next

        ' Only this reference to Word is released; no Quit is called, so Word and its document
        ' stay open.
        Marshal.ReleaseComObject(myApp)

    End Sub

End Class
