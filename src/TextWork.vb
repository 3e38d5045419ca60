' Reads the settings text file named by Hairetsu.sFilePathJ into Hairetsu.sArrayJ, then derives a
' drawing scale, the width, height, angle and color of the current text type, and a weight
' character, and stores them in shared Hairetsu members. Lines are recognized by a two-letter
' prefix, and when a prefix repeats, the last such line wins. The hs line holds 16 space-separated
' values, and the four lines right after it hold 10 values each, one per text type. LayerSep,
' LayerSep2 and LayerSep3 cut those lines into fixed-size string arrays, which TextIn converts to
' numbers.
Imports AutoCAD

Partial Public Class TextWork

    Public Property iDecimal As Integer
    ''' <summary>
    ''' Text-type number taken from the last cn line; TextIn turns 0 into 10, and when no cn line
    ''' exists the value left from an earlier call stays.
    ''' </summary>
    Public Property iTxtType As Integer 'DWG文字種類
    Public Property bFileSave As Boolean
    Public Property TTfrm As Integer
    Public Property flgMsg As Boolean

    Dim LineX() As Hairetsu.LINE
    Dim LineY() As Hairetsu.LINE
    Dim sUpBmExtndPrp As Single
    Dim sExtndPrp As Single
    Dim sArrayAll(,) As String
    Dim MmPerPnt As Single
    Dim CentrPoint(2) As Double
    Dim returnPnt(2) As Double
    Dim acadApp As AcadApplication = Nothing
    Dim TextH As Single
    Dim StartPoint(2) As Double
    Dim EndPoint(2) As Double
    Dim TextPoint(2) As Double

    ''' <summary>
    ''' Splits a line into 16 fields at single spaces. The first search starts at RmvStrNum, so a
    ''' tag before it is skipped. The line needs at least 16 spaces from there on, and two adjacent
    ''' spaces produce an empty field.
    ''' </summary>
    Function LayerSep(sLayerScale As String, RmvStrNum As Integer) As String()
        'レイヤSC設定文字列のパーツ切り出し処理

        Dim iPos(15) As Integer '文字位置
        Dim sLyrScPrt(15) As String '切り出し文字列
        Dim i As Integer

        '空白文字位置取得
        i = 0
        iPos(i) = sLayerScale.IndexOf(" ", RmvStrNum)
        For i = 1 To 15
            iPos(i) = sLayerScale.IndexOf(" ", iPos(i - 1) + 1)
        Next

        '数値部分切り出し
        For i = 0 To 14
            sLyrScPrt(i) = sLayerScale.Substring(iPos(i) + 1, iPos(i + 1) - iPos(i) - 1)
        Next i

        i = 15
        ' The last field runs to the end of the line and keeps its leading space.
        sLyrScPrt(i) = sLayerScale.Substring(iPos(i))

        Return sLyrScPrt

    End Function
    ''' <summary>
    ''' Same split as LayerSep, but into the 10 fields of a per-text-type row.
    ''' </summary>
    Function LayerSep2(sLayerScale As String, RmvStrNum As Integer) As String()
        'レイヤSC設定文字列のパーツ切り出し処理

        Dim iPos(9) As Integer '文字位置
        Dim sLyrScPrt(9) As String '切り出し文字列
        Dim i As Integer

        '空白文字位置取得
        i = 0
        iPos(i) = sLayerScale.IndexOf(" ", RmvStrNum)
        For i = 1 To 9
            iPos(i) = sLayerScale.IndexOf(" ", iPos(i - 1) + 1)
        Next

        '数値部分切り出し
        For i = 0 To 8
            sLyrScPrt(i) = sLayerScale.Substring(iPos(i) + 1, iPos(i + 1) - iPos(i) - 1)
        Next i

        i = 9
        sLyrScPrt(i) = sLayerScale.Substring(iPos(i))

        Return sLyrScPrt

    End Function
    Function LayerSep3(sLayerScale As String, RmvStrNum As Integer) As String()
        'レイヤSC設定文字列のパーツ切り出し処理

        Dim iPos(9) As Integer '文字位置
        Dim sLyrScPrt(9) As String '切り出し文字列
        Dim i As Integer

        '空白文字位置取得
        i = 0
        ' Separators here are runs of six spaces. The next search starts one character into the
        ' run, so a longer run would match again. Each field keeps the run's other five spaces in
        ' front of its text.
        iPos(i) = sLayerScale.IndexOf("      ", RmvStrNum)
        For i = 1 To 9
            iPos(i) = sLayerScale.IndexOf("      ", iPos(i - 1) + 1)
        Next

        '数値部分切り出し
        For i = 0 To 8
            sLyrScPrt(i) = sLayerScale.Substring(iPos(i) + 1, iPos(i + 1) - iPos(i) - 1)
        Next i

        i = 9
        sLyrScPrt(i) = sLayerScale.Substring(iPos(i))

        Return sLyrScPrt

    End Function
    Sub TextIn()
        'テキスト取り込み

        '設定ファイル読み込み
        Dim sLin As String
        Dim itmNumJ As Integer
        Dim iC As Integer
        Dim iR As Integer
        Dim iNexth As Integer
        Dim lskpd As String = ""
        Dim sFindhs As String = ""
        Dim iNumhs As Integer
        Dim sVal As Object
        Dim dFilExtndPrp(15) As Double
        Dim iFilExtndPrp(15) As Integer
        Dim iPrpMax As Integer

        '各種文字情報は Nextから見る
        Hairetsu.sArrayJ = System.IO.File.ReadAllLines(Hairetsu.sFilePathJ, System.Text.Encoding.Default)

        ' An empty file gives -1, so the loops do nothing and the missing hs line ends the method
        ' below.
        itmNumJ = UBound(Hairetsu.sArrayJ)
        For iR = 0 To itmNumJ
            sLin = Hairetsu.sArrayJ(iR)
            '参照スケール
            If Microsoft.VisualBasic.Left(sLin, 2) = "lg" Then
                lskpd = Microsoft.VisualBasic.Right(sLin, 1)
            End If
        Next
        ' The character after lg picks which hs field is the scale: a to f stand for 10 to 15, so
        ' "lg c" selects field 12, and any other character goes through Val.
        If lskpd = "a" Then
            iNumhs = 10
        ElseIf lskpd = "b" Then
            iNumhs = 11
        ElseIf lskpd = "c" Then
            iNumhs = 12
        ElseIf lskpd = "d" Then
            iNumhs = 13
        ElseIf lskpd = "e" Then
            iNumhs = 14
        ElseIf lskpd = "f" Then
            iNumhs = 15
        Else
            iNumhs = Val(lskpd)
        End If

        For iR = 0 To itmNumJ
            sLin = Hairetsu.sArrayJ(iR)
            '文字設定hs
            If Microsoft.VisualBasic.Left(sLin, 2) = "hs" Then
                sFindhs = sLin
                iNexth = iR
            End If
        Next
        ' The text sizes are read from the hs line, so there must be one.
        If sFindhs = "" Then
            MessageBox.Show("JWW書き出しデータに問題があります。", "読み込みエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        iC = 0
        iPrpMax = 2
        For Each sVal In LayerSep(sFindhs, iPrpMax)
            dFilExtndPrp(iC) = Val(sVal)
            iC = iC + 1
        Next
        ' If the selected field is 50, dScale becomes 0.02; a zero field yields Double infinity
        ' rather than an error.
        Hairetsu.dScale = 1 / dFilExtndPrp(iNumhs)

        'テキスト種類
        For iR = 0 To itmNumJ
            sLin = Hairetsu.sArrayJ(iR)
            If Microsoft.VisualBasic.Left(sLin, 2) = "cn" Then
                iTxtType = Microsoft.VisualBasic.Right(sLin, 1) '実行中文字の選択
            End If
        Next
        ' A 0 counts as type 10, so for a digit iTxtType - 1 below is an index from 0 to 9.
        If iTxtType = 0 Then
            iTxtType = 10
        End If

        'CADマニュアルp.93
        '文字の幅設定
        sLin = Hairetsu.sArrayJ(iNexth + 1)
        ' The four rows after the last hs line hold width, height, angle and color, with one value
        ' per text type; their split starts searching at index 3.
        iC = 0
        iPrpMax = 3
        For Each sVal In LayerSep2(sLin, iPrpMax)
            dFilExtndPrp(iC) = Val(sVal)
            iC = iC + 1
        Next
        Hairetsu.dhcw = dFilExtndPrp(iTxtType - 1)
        '文字の高さ設定
        sLin = Hairetsu.sArrayJ(iNexth + 2)
        iC = 0
        iPrpMax = 3
        For Each sVal In LayerSep2(sLin, iPrpMax)
            dFilExtndPrp(iC) = Val(sVal)
            iC = iC + 1
        Next
        Hairetsu.dhch = dFilExtndPrp(iTxtType - 1)
        '角度
        sLin = Hairetsu.sArrayJ(iNexth + 3)
        iC = 0
        iPrpMax = 3
        For Each sVal In LayerSep2(sLin, iPrpMax)
            dFilExtndPrp(iC) = Val(sVal)
            iC = iC + 1
        Next
        Hairetsu.dhcd = dFilExtndPrp(iTxtType - 1)
        '色
        sLin = Hairetsu.sArrayJ(iNexth + 4)
        iC = 0
        iPrpMax = 3
        ' Colors use six-space gaps, hence LayerSep3, and are converted with CInt, so a
        ' non-numeric field throws instead of becoming 0 as Val would.
        For Each sVal In LayerSep3(sLin, iPrpMax)
            iFilExtndPrp(iC) = CInt(sVal)
            iC = iC + 1
        Next
        Hairetsu.ihcc = iFilExtndPrp(iTxtType - 1)

        '駒文字を検索
        For iR = 0 To itmNumJ
            sLin = Hairetsu.sArrayJ(iR)
            If (Microsoft.VisualBasic.Left(sLin, 2) = "lc") Then
                ' The last lc line wins, and its final character is stored unchanged.
                Hairetsu.BscWght = Microsoft.VisualBasic.Right(sLin, 1)
            End If
        Next

    End Sub

End Class
