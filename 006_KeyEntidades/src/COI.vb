''' <summary>
''' Every String property starts as an empty string and every number or flag as zero or False, so a
''' new instance never holds Nothing.
''' </summary>
Public Class COI
    Public Property ID As String = ""
    Public Property CCoi As String = ""
    Public Property NCoi As String = ""
    Public Property Tipo As String = ""
    Public Property _Class As String = ""

    ''' <summary>
    ''' Each flag below starts False, so a new code has none of these settings until one is set.
    ''' </summary>
    Public Property Fisico As Boolean = False ' Considerar no Cálculo da Saldo Financeiro?
    Public Property Fiscal As Boolean = False ' O CoI é de uso fiscal?
    Public Property AReceber As Boolean = False ' Considerar no Cálculo de Contas a Receber?
    Public Property APagar As Boolean = False ' Considerar no Cálculo de Contas a Pagar?
    Public Property Comis As Boolean = False ' Compor Roteiro de Comissões?
    Public Property AVista As Boolean = False ' A Vista
    Public Property APrazo As Boolean = False ' A Prazo
    Public Property Conv As Boolean = False ' Conversão de Txt/Dbf/Xls
    Public Property Transf As Boolean = False ' Transferência Entre Contas Bancárias 
    Public Property Devol As Boolean = False ' Devolução de Compra
    Public Property Diverso As Boolean = False ' Com Cupom Fiscal
    Public Property CC As Boolean = False ' C/C de Cliente ou Fornecedor
    Public Property VDI As Boolean = False ' Venda Direta ao Inv
    Public Property CXV As Boolean = False ' Create by Consig View
    Public Property Consig As Boolean = False ' CoI para Controle de Veículos

    Public Property CContaD1 As Integer = 0
    Public Property CContaC1 As Integer = 0
    Public Property CContaD2 As Integer = 0
    Public Property CContaC2 As Integer = 0

    Public Property CCusto As Integer = 0

    Public Property _Base As Double = 0
    Public Property Desab As Boolean = False

    Public Property NatOPP As String = ""
    Public Property CSTTP As String = ""

    ''' <summary>
    ''' NFE is a Byte, so it can only hold 0 to 255.
    ''' </summary>
    Public Property NFE As Byte = 0
    Public Property IMOB As Integer = 0
    Public Property NCONTA As String = ""
    Public Property CCONTA As Integer = 0
    Public Property OBSCOI As String = ""

End Class
