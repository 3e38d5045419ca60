''' <summary>
''' WordWork、TextWork、レイアウトと画面が共有する配列と設定値。
''' </summary>
Public Module Hairetsu

    '座標
    Public Structure POINT
        Dim ptX As Double
        Dim ptY As Double
    End Structure

    '線分
    Public Structure LINE
        Dim StPoint As POINT
        Dim EnPoint As POINT
    End Structure

    '配置した文字
    Public Structure EACHTEXT
        Dim Contains As String
        Dim Axis As POINT
        Dim SheetNum As Integer
        Dim ClmnCnt As Integer
    End Structure

    'セルの格子位置（1から）
    Public Structure EDGE
        Dim X As Integer
        Dim Y As Integer
    End Structure

    Public Structure HOME
        Dim StEdg As EDGE
        ''' <summary>
        ''' StEdg is the cell's top-left grid corner and EnEdg its bottom-right. TableDraw1 reads
        ''' Ptch and Hrate at StEdg minus one and at EnEdg, so a cell spanning columns 1 to 2 uses
        ''' Ptch(0) and Ptch(2).
        ''' </summary>
        Dim EnEdg As EDGE
    End Structure

    Public Structure CELL
        Dim Text() As String
        ''' <summary>
        ''' TableDraw1 centres the text lines vertically for 1, pushes them to the bottom for 3, and
        ''' starts them at the cell top otherwise.
        ''' </summary>
        Dim Algnmnt As Integer
        Dim stHome As HOME
    End Structure

    '表
    Public Structure TABLE
        Dim RowTxtAll As String
        Dim Ptch() As Double
        ''' <summary>
        ''' Ptch holds grid-line X positions in points, scaled by MmPerPnt. Hrate holds grid-line
        ''' positions in rows, scaled by RowHeight.
        ''' </summary>
        Dim Hrate() As Integer
        Dim stCell() As CELL
        Dim RowNum As Integer
        ''' <summary>
        ''' Index of the MakeEachText entry the table hangs from; -1 means the table is not drawn.
        ''' </summary>
        Dim PstnNum As Integer
        Dim SheetNum As Integer
        Dim ClmnCnt As Integer
    End Structure

    'Wordから読み込み（WordWork.GetWord）
    Public stTable() As TABLE
    Public GetEachText() As String
    Public TableCnt As Integer
    Public MaxPtch As Double
    ''' <summary>
    ''' Form1 ends the program when this is -1 after GetWord.
    ''' </summary>
    Public CndMode_Word As Integer

    'Jw_cadのファイルから読み込み（TextWork.TextIn）
    Public sArrayJ() As String
    Public dScale As Double
    Public dhcw As Double
    Public dhch As Double
    Public dhcd As Double
    Public ihcc As Integer
    Public BscWght As String
    Public sFilePathJ As String
    Public sFilePathAll As String

    '画面の設定
    Public LayoutFlg As Boolean
    Public CollumnNum As Integer
    Public OutputShtNum As Integer
    Public HojosenFlg As Boolean
    ''' <summary>
    ''' 1 when rdoKeisen is checked. It shortens the last column to YukouRightRowNum rows and adds
    ''' the HojosenPrt line.
    ''' </summary>
    Public ZuwakuType As Integer
    Public RowHeight As Double
    Public YukouAveRowNum As Integer
    Public YukouRightRowNum As Integer
    Public sRaitio As Single
    Public sTextH As Single
    Public AcadScl As Double
    Public StrWidth As Double
    Public StrHeight As Double
    Public StrPitch As Double
    Public StrColor As Integer

    'レイアウトの結果
    Public MakeEachText() As EACHTEXT
    Public MaxSheetNum As Integer
    Public YukouAveRow As Double
    Public YukouRightRow As Double
    ''' <summary>
    ''' HojosenFll is the four-sided frame, HojosenVrt the column dividers, and HojosenPrt the
    ''' title-block line, or empty.
    ''' </summary>
    Public HojosenFll() As LINE
    Public HojosenPrt() As LINE
    Public HojosenVrt() As LINE

    'A1シートの寸法(mm)
    Public TopMargin As Double = 20
    ''' <summary>
    ''' X of each column's text axis in mm. MakeLayout uses Column2 only when CollumnNum is 2 and
    ''' Column4 otherwise.
    ''' </summary>
    Public Column2() As Double = {20, 420}
    Public Column4() As Double = {20, 220, 420, 620}

    Public MyCal As New ClassLibraryThings.Calculation

End Module
