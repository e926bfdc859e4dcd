' Stand-in for Microsoft.Office.Interop.Excel (Excel through COM, which this machine lacks): the
' members that the grid export calls, keeping the workbook in memory with ClosedXML 0.95.4 and
' saving it as a real .xlsx file.
Imports ClosedXML.Excel

Public Class Application
    Public ReadOnly Property Workbooks As New Workbooks
    Public Property ScreenUpdating As Boolean = True
    ''' <summary>Excel's overwrite prompt; SaveAs here replaces an existing file either way.</summary>
    Public Property DisplayAlerts As Boolean = True

    Public Sub Quit()
    End Sub
End Class

Public Class Workbooks
    ''' <summary>A new workbook with one sheet, as Excel makes it.</summary>
    Public Function Add() As Workbook
        Dim pasta As New XLWorkbook
        pasta.AddWorksheet("Sheet1")
        Return New Workbook(pasta)
    End Function
End Class

Public Class Workbook
    Private ReadOnly pasta As XLWorkbook

    Friend Sub New(pasta As XLWorkbook)
        Me.pasta = pasta
        Worksheets = New Sheets(pasta)
    End Sub

    Public ReadOnly Property Worksheets As Sheets

    Public Sub Close()
        pasta.Dispose()
    End Sub
End Class

Public Class Sheets
    Private ReadOnly pasta As XLWorkbook

    Friend Sub New(pasta As XLWorkbook)
        Me.pasta = pasta
    End Sub

    ''' <summary>A new sheet, placed first and made the active one, as Excel does.</summary>
    Public Function Add() As Worksheet
        Dim folha = pasta.AddWorksheet("Sheet" & (pasta.Worksheets.Count + 1), 1)
        folha.SetTabActive()
        Return New Worksheet(folha)
    End Function
End Class

Public Class Worksheet
    Private ReadOnly folha As IXLWorksheet

    Friend Sub New(folha As IXLWorksheet)
        Me.folha = folha
    End Sub

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(folha, 0, 0, False)
        End Get
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Return Cells
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return New Range(folha, 0, 0, True)
        End Get
    End Property

    ''' <summary>Saves the whole workbook as .xlsx.</summary>
    Public Sub SaveAs(arquivo As String)
        folha.Workbook.SaveAs(arquivo)
    End Sub
End Class

''' <summary>
''' A cell (linha and coluna), a row (coluna 0), a column (linha 0) or the whole sheet (both 0).
''' Of a range of columns, Item(n) is column n; of a range of rows, Item("n:n") is row n.
''' </summary>
Public Class Range
    Private ReadOnly folha As IXLWorksheet
    Private ReadOnly linha As Integer
    Private ReadOnly coluna As Integer
    Private ReadOnly deColunas As Boolean

    Friend Sub New(folha As IXLWorksheet, linha As Integer, coluna As Integer, deColunas As Boolean)
        Me.folha = folha
        Me.linha = linha
        Me.coluna = coluna
        Me.deColunas = deColunas
    End Sub

    Default Public ReadOnly Property Item(linha As Object, coluna As Object) As Range
        Get
            Return New Range(folha, CInt(linha), CInt(coluna), False)
        End Get
    End Property

    Default Public ReadOnly Property Item(indice As Object) As Range
        Get
            If deColunas Then Return New Range(folha, 0, CInt(indice), False)
            Return New Range(folha, CInt(indice.ToString().Split(":"c)(0)), 0, False)
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return New Range(folha, 0, coluna, True)
        End Get
    End Property

    Public ReadOnly Property EntireColumn As Range
        Get
            Return Columns
        End Get
    End Property

    Public Property Value As Object
        Get
            Return folha.Cell(linha, coluna).Value
        End Get
        Set(valor As Object)
            folha.Cell(linha, coluna).Value = valor
        End Set
    End Property

    Public ReadOnly Property Font As Font
        Get
            Return New Font(Estilo.Font)
        End Get
    End Property

    ''' <summary>Excel's alignment numbers: 2 or -4131 left, 3 or -4108 centre, 4 or -4152 right.</summary>
    Public WriteOnly Property HorizontalAlignment As Object
        Set(valor As Object)
            Select Case CInt(valor)
                Case 2, -4131 : Estilo.Alignment.Horizontal = XLAlignmentHorizontalValues.Left
                Case 3, -4108 : Estilo.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
                Case 4, -4152 : Estilo.Alignment.Horizontal = XLAlignmentHorizontalValues.Right
                Case Else : Estilo.Alignment.Horizontal = XLAlignmentHorizontalValues.General
            End Select
        End Set
    End Property

    Private ReadOnly Property Estilo As IXLStyle
        Get
            If linha = 0 AndAlso coluna = 0 Then Return folha.Style
            If coluna = 0 Then Return folha.Row(linha).Style
            If linha = 0 Then Return folha.Column(coluna).Style
            Return folha.Cell(linha, coluna).Style
        End Get
    End Property

    ''' <summary>Selection has no effect on the saved file.</summary>
    Public Sub [Select]()
    End Sub

    ''' <summary>Removes a column, shifting the ones to its right; of the whole sheet, clears it.</summary>
    Public Sub Delete()
        If coluna = 0 Then folha.Clear() Else folha.Column(coluna).Delete()
    End Sub

    ''' <summary>Fits the width of the column, or of every used column, to its contents.</summary>
    Public Sub AutoFit()
        If coluna = 0 Then folha.ColumnsUsed().AdjustToContents() Else folha.Column(coluna).AdjustToContents()
    End Sub
End Class

Public Class Font
    Private ReadOnly fonte As IXLFont

    Friend Sub New(fonte As IXLFont)
        Me.fonte = fonte
    End Sub

    ''' <summary>Excel's style names, e.g. "Bold" or "Bold Italic".</summary>
    Public WriteOnly Property FontStyle As String
        Set(valor As String)
            fonte.Bold = valor.Contains("Bold")
            fonte.Italic = valor.Contains("Italic")
        End Set
    End Property

    Public WriteOnly Property Size As Double
        Set(valor As Double)
            fonte.FontSize = valor
        End Set
    End Property
End Class
