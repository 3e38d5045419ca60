''' <summary>
''' Copies the form's settings into the shared Hairetsu fields, then has WordWork.GetWord read the
''' text. A CndMode_Word of -1 after that read ends the whole program. The Jw_cad button loads the
''' temp file through TextWork.TextIn and takes text width, height, pitch and colour from it. It
''' then lays out, writes the result back and closes the form, or stops with no output if TextIn
''' left dScale at 0. The AutoCAD button sets dScale from the scale box and uses one text height for
''' both width and height. It then lays out and draws, leaving the form open. MakeLayout reads these
''' fields, so they must be set before it runs.
''' </summary>
Public Class Form1

    '画面の設定をHairetsuへ書き、Wordを読む（読めなかったときFalse：GetWordが中止を告げたので終了する）
    Private Function ReadWord() As Boolean
        LayoutFlg = chkLayout.Checked
        CollumnNum = CInt(nudCollumn.Value)
        OutputShtNum = CInt(nudSheet.Value)
        HojosenFlg = chkHojosen.Checked
        If rdoKeisen.Checked Then
            ZuwakuType = 1
        Else
            ZuwakuType = 0
        End If
        RowHeight = nudRowHeight.Value
        YukouAveRowNum = CInt(nudRows.Value)
        YukouRightRowNum = CInt(nudRightRows.Value)
        sRaitio = nudRaitio.Value
        sTextH = nudTextH.Value
        ' The scale box is inverted, so a value of 2 gives 0.5, and every layout length divided by
        ' dScale doubles.
        AcadScl = 1 / nudScale.Value
        sFilePathJ = System.IO.Path.Combine(CurDir(), "JWC_TEMP.TXT")
        sFilePathAll = System.IO.Path.Combine(CurDir(), "JWC_TEMP_ALL.TXT")
        Dim ww As New WordWork
        ww.GetWord()
        Return CndMode_Word <> -1
    End Function

    'Jw_cadの外部変形：JWC_TEMP.TXTを読み、書き戻して終了する
    Private Sub btnJwOut_Click(sender As Object, e As EventArgs) Handles btnJwOut.Click
        If Not ReadWord() Then End
        dScale = 0
        Dim tw As New TextWork
        tw.TextIn()
        ' TextIn sets dScale only when it finds a scale, so 0 here means nothing was read and
        ' nothing is written.
        If dScale = 0 Then Exit Sub
        StrWidth = dhcw
        StrHeight = dhch
        StrPitch = dhcd
        StrColor = ihcc
        Dim lw As New LayoutWork
        lw.MakeLayout()
        tw.TextOut()
        Me.Close()
    End Sub

    'AutoCADへ作図する（画面は開いたまま）
    Private Sub btnAcadOut_Click(sender As Object, e As EventArgs) Handles btnAcadOut.Click
        If Not ReadWord() Then End
        dScale = AcadScl
        StrWidth = sTextH
        StrHeight = sTextH
        Dim lw As New LayoutWork
        lw.MakeLayout()
        Dim tw As New TextWork
        tw.AcadOut()
    End Sub

End Class
