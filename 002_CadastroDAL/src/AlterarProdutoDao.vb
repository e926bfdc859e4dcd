Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL
Imports Extencoes_Solar.Solar


''' <summary>
''' Writes one PRODUTO row back to the database with a single UPDATE built at run time. Only members
''' that carry a value go into the SET list, so a blank or missing member leaves the stored column
''' as it is rather than clearing it.
''' </summary>
Public Class AlterarProdutoDao
    ''' <summary>
    ''' Holds the open transaction for the length of one call only; both methods reset it to Nothing
    ''' in their Finally blocks.
    ''' </summary>
    Private _transacao As OleDbTransaction = Nothing
    ''' <summary>
    ''' Must be set before either method is called. Every member is read, so a Nothing here throws
    ''' on the first column and the transaction is rolled back.
    ''' </summary>
    Public _PRODUTO As PRODUTO
    ''' <summary>
    ''' Created once with the instance, then disposed and set to Nothing at the end of either
    ''' method. An instance can therefore run only one update, and a second call on it fails as soon
    ''' as it touches Command. Create a new AlterarProdutoDao for each save.
    ''' </summary>
    Private Command As New OleDbCommand

    ''' <summary>
    ''' Returns True once the statement has run and the transaction is committed. Every failure
    ''' comes back as an exception, so False is never returned. The affected row count is not
    ''' checked, so a CProd that matches no row still commits and returns True.
    ''' </summary>
    Public Function AlterarProduto() As Boolean

        Dim r As Boolean = False
        ' The Try covers connecting as well as building and running the statement, so a failure in
        ' Conectar or BeginTransaction also reaches Catch and Finally. In that case _transacao is
        ' still Nothing, so the Rollback is skipped, but Desconectar still runs.
        Try
            ' Opens the connection through Conexao. The transaction, the command and the closing
            ' Desconectar all go through Conexao.connection, so every step of this call works on
            ' the connection opened here rather than on one owned by this class.
            Conexao.Conectar()
            ' ReadCommitted transaction around a single UPDATE, so the row changes in full or not
            ' at all.
            _transacao = Conexao.connection.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
            ' Binds the command to the connection the transaction was begun on. The Transaction
            ' assignment further down only works when the command and the transaction share that
            ' connection.
            Command.Connection = Conexao.connection
            With Command
                .Connection = Conexao.connection
                ' Text makes the provider treat CommandText as an SQL statement rather than as a
                ' table or procedure name.
                .CommandType = CommandType.Text
                ' Stays empty until every row has been examined, because the statement can only be
                ' built once the SET list is complete.
                Dim strSQL As String = ""
                ' Row i holds the "Column=" text in slot 0 and either "?" or "" in slot 1. The
                ' bound 116 gives rows 0 to 116. Row 116 is never filled, and the loop below skips
                ' it because Visual Basic compares Nothing as equal to "".
                Dim Colunas(116, 1) As Object
                ' Index for the join further down, which visits every row whether it was filled or
                ' not.
                Dim iColunas As Integer = 0
                ' Declared as Object, so the & joins and the later comparisons and Left/Right
                ' calls on it are resolved at run time. It ends holding the comma-separated SET
                ' list as a String.
                Dim sColunas As Object = ""
                Dim sValores As Object = ""

                ' OLE DB binds "?" parameters by position, not by name. Each row adds its
                ' parameter in the same step that marks it "?", and the loop emits rows in index
                ' order, so the N-th placeholder always meets the N-th parameter. Reordering rows,
                ' or adding a parameter without its "?" (or the reverse), shifts every later value
                ' into the wrong column.
                Colunas(0, 0) = "CGru=" : If (_PRODUTO.CGru IsNot Nothing) Then Colunas(0, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CGru) Else Colunas(0, 1) = ""
                ' Rows 0 to 2 test only for Nothing, so any value they hold is bound as it is,
                ' with no trimming or length cut. AddWithValue takes the parameter's type from the
                ' member's run-time value, so the member's type decides how the provider sends it.
                Colunas(1, 0) = "CSub=" : If (_PRODUTO.CSub IsNot Nothing) Then Colunas(1, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CSub) Else Colunas(1, 1) = ""
                Colunas(2, 0) = "CSec=" : If (_PRODUTO.CSec IsNot Nothing) Then Colunas(2, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CSec) Else Colunas(2, 1) = ""
                ' Text members are trimmed and written only when something is left, so a value
                ' made of spaces counts as empty and leaves the column unchanged. Trim is called
                ' directly, so a text member that is Nothing throws here and rolls back the whole
                ' update. Left cuts the trimmed text to the column width, here 3 characters.
                Colunas(3, 0) = "Tipo=" : If (_PRODUTO.Tipo.Trim <> "") Then Colunas(3, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Tipo.Trim, 3)) Else Colunas(3, 1) = ""
                ' ORIG_MERC sits between two trimmed text rows but is handled like the numeric
                ' rows. Only Nothing skips it, and its value is bound without Trim or Left.
                Colunas(4, 0) = "ORIG_MERC=" : If (_PRODUTO.ORIG_MERC IsNot Nothing) Then Colunas(4, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ORIG_MERC) Else Colunas(4, 1) = ""
                ' CprodForn follows the trimmed-text rule with a limit of 50. For example, "  X123
                ' " is written as "X123", and a trimmed 60-character code keeps only its first 50
                ' characters.
                Colunas(5, 0) = "CprodForn=" : If (_PRODUTO.CprodForn.Trim <> "") Then Colunas(5, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CprodForn.Trim, 50)) Else Colunas(5, 1) = ""
                ' Example: a 300-character name is trimmed, and only its first 255 characters are
                ' written.
                Colunas(6, 0) = "NProd=" : If (_PRODUTO.NProd.Trim <> "") Then Colunas(6, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.NProd.Trim, 255)) Else Colunas(6, 1) = ""
                ' Example of the 2-character limit: " KG " is trimmed to "KG" and written whole,
                ' while "UNID" is written as "UN".
                Colunas(7, 0) = "Un=" : If (_PRODUTO.Un.Trim <> "") Then Colunas(7, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Un.Trim, 2)) Else Colunas(7, 1) = ""
                ' Ref keeps at most 150 characters after trimming, Original on the next row at
                ' most 250, and Marca at most 20. Each limit applies only when the trimmed text is
                ' not empty; otherwise the row gets "" and no parameter.
                Colunas(8, 0) = "Ref=" : If (_PRODUTO.Ref.Trim <> "") Then Colunas(8, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Ref.Trim, 150)) Else Colunas(8, 1) = ""
                Colunas(9, 0) = "Original=" : If (_PRODUTO.Original.Trim <> "") Then Colunas(9, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Original.Trim, 250)) Else Colunas(9, 1) = ""
                Colunas(10, 0) = "Marca=" : If (_PRODUTO.Marca.Trim <> "") Then Colunas(10, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Marca.Trim, 20)) Else Colunas(10, 1) = ""
                ' Members tested with IsNot Nothing are written whenever they hold a value,
                ' including 0 or False; only Nothing leaves the column alone.
                Colunas(11, 0) = "Fisico=" : If (_PRODUTO.Fisico IsNot Nothing) Then Colunas(11, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Fisico) Else Colunas(11, 1) = ""
                Colunas(12, 0) = "Fiscal=" : If (_PRODUTO.Fiscal IsNot Nothing) Then Colunas(12, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Fiscal) Else Colunas(12, 1) = ""
                Colunas(13, 0) = "FisicoP=" : If (_PRODUTO.FisicoP IsNot Nothing) Then Colunas(13, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.FisicoP) Else Colunas(13, 1) = ""
                Colunas(14, 0) = "FiscalP=" : If (_PRODUTO.FiscalP IsNot Nothing) Then Colunas(14, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.FiscalP) Else Colunas(14, 1) = ""
                Colunas(15, 0) = "Reserva=" : If (_PRODUTO.Reserva IsNot Nothing) Then Colunas(15, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Reserva) Else Colunas(15, 1) = ""
                Colunas(16, 0) = "Fabrica=" : If (_PRODUTO.Fabrica IsNot Nothing) Then Colunas(16, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Fabrica) Else Colunas(16, 1) = ""
                Colunas(17, 0) = "ADescC=" : If (_PRODUTO.ADescC IsNot Nothing) Then Colunas(17, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ADescC) Else Colunas(17, 1) = ""
                Colunas(18, 0) = "AICMSC=" : If (_PRODUTO.AICMSC IsNot Nothing) Then Colunas(18, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AICMSC) Else Colunas(18, 1) = ""
                Colunas(19, 0) = "AFrete=" : If (_PRODUTO.AFrete IsNot Nothing) Then Colunas(19, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AFrete) Else Colunas(19, 1) = ""
                Colunas(20, 0) = "AIPI=" : If (_PRODUTO.AIPI IsNot Nothing) Then Colunas(20, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AIPI) Else Colunas(20, 1) = ""
                Colunas(21, 0) = "AOutro=" : If (_PRODUTO.AOutro IsNot Nothing) Then Colunas(21, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AOutro) Else Colunas(21, 1) = ""
                Colunas(22, 0) = "FabIPI=" : If (_PRODUTO.FabIPI IsNot Nothing) Then Colunas(22, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.FabIPI) Else Colunas(22, 1) = ""
                Colunas(23, 0) = "CMC=" : If (_PRODUTO.CMC IsNot Nothing) Then Colunas(23, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CMC) Else Colunas(23, 1) = ""
                Colunas(24, 0) = "AICMSD=" : If (_PRODUTO.AICMSD IsNot Nothing) Then Colunas(24, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AICMSD) Else Colunas(24, 1) = ""
                Colunas(25, 0) = "CMV=" : If (_PRODUTO.CMV IsNot Nothing) Then Colunas(25, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CMV) Else Colunas(25, 1) = ""
                Colunas(26, 0) = "ALucro=" : If (_PRODUTO.ALucro IsNot Nothing) Then Colunas(26, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ALucro) Else Colunas(26, 1) = ""
                Colunas(27, 0) = "Venda=" : If (_PRODUTO.Venda IsNot Nothing) Then Colunas(27, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Venda) Else Colunas(27, 1) = ""
                Colunas(28, 0) = "VVista=" : If (_PRODUTO.VVista IsNot Nothing) Then Colunas(28, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.VVista) Else Colunas(28, 1) = ""
                Colunas(29, 0) = "VMinimo=" : If (_PRODUTO.VMinimo IsNot Nothing) Then Colunas(29, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.VMinimo) Else Colunas(29, 1) = ""
                Colunas(30, 0) = "ADescV=" : If (_PRODUTO.ADescV IsNot Nothing) Then Colunas(30, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ADescV) Else Colunas(30, 1) = ""
                Colunas(31, 0) = "QMaximo=" : If (_PRODUTO.QMaximo IsNot Nothing) Then Colunas(31, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.QMaximo) Else Colunas(31, 1) = ""
                Colunas(32, 0) = "QMinimo=" : If (_PRODUTO.QMinimo IsNot Nothing) Then Colunas(32, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.QMinimo) Else Colunas(32, 1) = ""
                Colunas(33, 0) = "QEmb=" : If (_PRODUTO.QEmb IsNot Nothing) Then Colunas(33, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.QEmb) Else Colunas(33, 1) = ""
                ' The brackets are part of the text copied into the SQL and quote the name as an
                ' identifier; keep them if this row changes. The same holds for [Comp].
                Colunas(34, 0) = "[Local]=" : If (_PRODUTO.Local.Trim <> "") Then Colunas(34, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Local.Trim, 20)) Else Colunas(34, 1) = ""
                ' [Local] above and [Comp] further down are the only bracketed names. Every other
                ' name, such as AComis here, is copied into the SQL exactly as it is stored in
                ' slot 0.
                Colunas(35, 0) = "AComis=" : If (_PRODUTO.AComis IsNot Nothing) Then Colunas(35, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AComis) Else Colunas(35, 1) = ""
                Colunas(36, 0) = "AISS=" : If (_PRODUTO.AISS IsNot Nothing) Then Colunas(36, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AISS) Else Colunas(36, 1) = ""
                Colunas(37, 0) = "ASTrib=" : If (_PRODUTO.ASTrib IsNot Nothing) Then Colunas(37, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ASTrib) Else Colunas(37, 1) = ""
                ' ClFisc is cut to 13 characters after trimming. A trimmed value of 13 characters
                ' or fewer is written unchanged.
                Colunas(38, 0) = "ClFisc=" : If (_PRODUTO.ClFisc.Trim <> "") Then Colunas(38, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.ClFisc.Trim, 13)) Else Colunas(38, 1) = ""
                ' Obs is trimmed but not shortened, unlike the other text columns.
                Colunas(39, 0) = "Obs=" : If (_PRODUTO.Obs.Trim <> "") Then Colunas(39, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Obs.Trim) Else Colunas(39, 1) = ""
                ' CBarra shares the 13-character limit of ClFisc, so a 14-character code is
                ' written without its last character.
                Colunas(40, 0) = "CBarra=" : If (_PRODUTO.CBarra.Trim <> "") Then Colunas(40, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CBarra.Trim, 13)) Else Colunas(40, 1) = ""
                ' Bitola is limited to 20 characters, the same width used for Marca and [Local].
                Colunas(41, 0) = "Bitola=" : If (_PRODUTO.Bitola.Trim <> "") Then Colunas(41, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Bitola.Trim, 20)) Else Colunas(41, 1) = ""
                ' Date members are written only when IsDate accepts them. The member itself is
                ' passed as the parameter, not a converted date, and anything IsDate rejects
                ' leaves the column unchanged.
                Colunas(42, 0) = "DVenc=" : If (IsDate(_PRODUTO.DVenc)) Then Colunas(42, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DVenc) Else Colunas(42, 1) = ""
                ' [Comp] and Larg on the next row are both cut to 10 characters, and Espe to 50.
                ' Each of the three is skipped when it trims to empty.
                Colunas(43, 0) = "[Comp]=" : If (_PRODUTO.Comp.Trim <> "") Then Colunas(43, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Comp.Trim, 10)) Else Colunas(43, 1) = ""
                Colunas(44, 0) = "Larg=" : If (_PRODUTO.Larg.Trim <> "") Then Colunas(44, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Larg.Trim, 10)) Else Colunas(44, 1) = ""
                Colunas(45, 0) = "Espe=" : If (_PRODUTO.Espe.Trim <> "") Then Colunas(45, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Espe.Trim, 50)) Else Colunas(45, 1) = ""
                ' MPreco through VPromo go back to the Nothing-only rule, so each is bound exactly
                ' as the entity holds it.
                Colunas(46, 0) = "MPreco=" : If (_PRODUTO.MPreco IsNot Nothing) Then Colunas(46, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.MPreco) Else Colunas(46, 1) = ""
                Colunas(47, 0) = "NEstoque=" : If (_PRODUTO.NEstoque IsNot Nothing) Then Colunas(47, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.NEstoque) Else Colunas(47, 1) = ""
                Colunas(48, 0) = "NHabil=" : If (_PRODUTO.NHabil IsNot Nothing) Then Colunas(48, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.NHabil) Else Colunas(48, 1) = ""
                Colunas(49, 0) = "MCF=" : If (_PRODUTO.MCF IsNot Nothing) Then Colunas(49, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.MCF) Else Colunas(49, 1) = ""
                Colunas(50, 0) = "APromo=" : If (_PRODUTO.APromo IsNot Nothing) Then Colunas(50, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.APromo) Else Colunas(50, 1) = ""
                Colunas(51, 0) = "Promo=" : If (_PRODUTO.Promo IsNot Nothing) Then Colunas(51, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Promo) Else Colunas(51, 1) = ""
                Colunas(52, 0) = "VPromo=" : If (_PRODUTO.VPromo IsNot Nothing) Then Colunas(52, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.VPromo) Else Colunas(52, 1) = ""
                ' DPromo starts a run of five date rows, through DUVen, that all use IsDate.
                ' IsDate returns False for Nothing, so a date member left as Nothing is skipped
                ' and does not throw, unlike the trimmed text members.
                Colunas(53, 0) = "DPromo=" : If (IsDate(_PRODUTO.DPromo)) Then Colunas(53, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DPromo) Else Colunas(53, 1) = ""
                Colunas(54, 0) = "DCad=" : If (IsDate(_PRODUTO.DCad)) Then Colunas(54, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DCad) Else Colunas(54, 1) = ""
                Colunas(55, 0) = "DUReaj=" : If (IsDate(_PRODUTO.DUReaj)) Then Colunas(55, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DUReaj) Else Colunas(55, 1) = ""
                Colunas(56, 0) = "DUCom=" : If (IsDate(_PRODUTO.DUCom)) Then Colunas(56, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DUCom) Else Colunas(56, 1) = ""
                Colunas(57, 0) = "DUVen=" : If (IsDate(_PRODUTO.DUVen)) Then Colunas(57, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DUVen) Else Colunas(57, 1) = ""
                ' From AEspec onward the Nothing-only rows resume, and rows 58 to 72 add no text
                ' handling of their own.
                Colunas(58, 0) = "AEspec=" : If (_PRODUTO.AEspec IsNot Nothing) Then Colunas(58, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AEspec) Else Colunas(58, 1) = ""
                Colunas(59, 0) = "UFabrica=" : If (_PRODUTO.UFabrica IsNot Nothing) Then Colunas(59, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UFabrica) Else Colunas(59, 1) = ""
                Colunas(60, 0) = "UADesc=" : If (_PRODUTO.UADesc IsNot Nothing) Then Colunas(60, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UADesc) Else Colunas(60, 1) = ""
                Colunas(61, 0) = "UAFrete=" : If (_PRODUTO.UAFrete IsNot Nothing) Then Colunas(61, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UAFrete) Else Colunas(61, 1) = ""
                Colunas(62, 0) = "UAIPI=" : If (_PRODUTO.UAIPI IsNot Nothing) Then Colunas(62, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UAIPI) Else Colunas(62, 1) = ""
                Colunas(63, 0) = "UFabIPI=" : If (_PRODUTO.UFabIPI IsNot Nothing) Then Colunas(63, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UFabIPI) Else Colunas(63, 1) = ""
                Colunas(64, 0) = "UCMC=" : If (_PRODUTO.UCMC IsNot Nothing) Then Colunas(64, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UCMC) Else Colunas(64, 1) = ""
                Colunas(65, 0) = "UCMV=" : If (_PRODUTO.UCMV IsNot Nothing) Then Colunas(65, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UCMV) Else Colunas(65, 1) = ""
                Colunas(66, 0) = "UALucro=" : If (_PRODUTO.UALucro IsNot Nothing) Then Colunas(66, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UALucro) Else Colunas(66, 1) = ""
                Colunas(67, 0) = "UVVista=" : If (_PRODUTO.UVVista IsNot Nothing) Then Colunas(67, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UVVista) Else Colunas(67, 1) = ""
                Colunas(68, 0) = "UVenda=" : If (_PRODUTO.UVenda IsNot Nothing) Then Colunas(68, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UVenda) Else Colunas(68, 1) = ""
                Colunas(69, 0) = "UMED=" : If (_PRODUTO.UMED IsNot Nothing) Then Colunas(69, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UMED) Else Colunas(69, 1) = ""
                Colunas(70, 0) = "CPerc=" : If (_PRODUTO.CPerc IsNot Nothing) Then Colunas(70, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CPerc) Else Colunas(70, 1) = ""
                Colunas(71, 0) = "CCliFor=" : If (_PRODUTO.CCliFor IsNot Nothing) Then Colunas(71, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CCliFor) Else Colunas(71, 1) = ""
                Colunas(72, 0) = "Lote=" : If (_PRODUTO.Lote IsNot Nothing) Then Colunas(72, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Lote) Else Colunas(72, 1) = ""
                ' CST is cut to 3 characters and UNC on the next row to 2. For example, a trimmed
                ' UNC of "PCT" is written as "PC".
                Colunas(73, 0) = "CST=" : If (_PRODUTO.CST.Trim <> "") Then Colunas(73, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CST.Trim, 3)) Else Colunas(73, 1) = ""
                Colunas(74, 0) = "UNC=" : If (_PRODUTO.UNC.Trim <> "") Then Colunas(74, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.UNC.Trim, 2)) Else Colunas(74, 1) = ""
                Colunas(75, 0) = "FabFisc=" : If (_PRODUTO.FabFisc IsNot Nothing) Then Colunas(75, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.FabFisc) Else Colunas(75, 1) = ""
                Colunas(76, 0) = "Depos=" : If (_PRODUTO.Depos IsNot Nothing) Then Colunas(76, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Depos) Else Colunas(76, 1) = ""
                Colunas(77, 0) = "Consig=" : If (_PRODUTO.Consig IsNot Nothing) Then Colunas(77, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Consig) Else Colunas(77, 1) = ""
                Colunas(78, 0) = "Empres=" : If (_PRODUTO.Empres IsNot Nothing) Then Colunas(78, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Empres) Else Colunas(78, 1) = ""
                ' RETVD is the only text member limited to 7 characters. RetVN on the next row is
                ' bound as it stands.
                Colunas(79, 0) = "RETVD=" : If (_PRODUTO.RETVD.Trim <> "") Then Colunas(79, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.RETVD.Trim, 7)) Else Colunas(79, 1) = ""
                Colunas(80, 0) = "RetVN=" : If (_PRODUTO.RetVN IsNot Nothing) Then Colunas(80, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.RetVN) Else Colunas(80, 1) = ""
                Colunas(81, 0) = "AVenda=" : If (_PRODUTO.AVenda IsNot Nothing) Then Colunas(81, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AVenda) Else Colunas(81, 1) = ""
                Colunas(82, 0) = "AVVista=" : If (_PRODUTO.AVVista IsNot Nothing) Then Colunas(82, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AVVista) Else Colunas(82, 1) = ""
                Colunas(83, 0) = "AVMinimo=" : If (_PRODUTO.AVMinimo IsNot Nothing) Then Colunas(83, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AVMinimo) Else Colunas(83, 1) = ""
                Colunas(84, 0) = "AVPromo=" : If (_PRODUTO.AVPromo IsNot Nothing) Then Colunas(84, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AVPromo) Else Colunas(84, 1) = ""
                ' Lock is written without brackets, so it reaches the SQL text as Lock=?.
                Colunas(85, 0) = "Lock=" : If (_PRODUTO.Lock IsNot Nothing) Then Colunas(85, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Lock) Else Colunas(85, 1) = ""
                Colunas(86, 0) = "Grade=" : If (_PRODUTO.Grade IsNot Nothing) Then Colunas(86, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Grade) Else Colunas(86, 1) = ""
                Colunas(87, 0) = "ART=" : If (_PRODUTO.ART IsNot Nothing) Then Colunas(87, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ART) Else Colunas(87, 1) = ""
                Colunas(88, 0) = "AICMSDST=" : If (_PRODUTO.AICMSDST IsNot Nothing) Then Colunas(88, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AICMSDST) Else Colunas(88, 1) = ""
                Colunas(89, 0) = "AST=" : If (_PRODUTO.AST IsNot Nothing) Then Colunas(89, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AST) Else Colunas(89, 1) = ""
                Colunas(90, 0) = "AComisAP=" : If (_PRODUTO.AComisAP IsNot Nothing) Then Colunas(90, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AComisAP) Else Colunas(90, 1) = ""
                Colunas(91, 0) = "AComisAV=" : If (_PRODUTO.AComisAV IsNot Nothing) Then Colunas(91, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AComisAV) Else Colunas(91, 1) = ""
                Colunas(92, 0) = "AFx=" : If (_PRODUTO.AFx IsNot Nothing) Then Colunas(92, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AFx) Else Colunas(92, 1) = ""
                Colunas(93, 0) = "AIF=" : If (_PRODUTO.AIF IsNot Nothing) Then Colunas(93, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AIF) Else Colunas(93, 1) = ""
                Colunas(94, 0) = "NMo=" : If (_PRODUTO.NMo IsNot Nothing) Then Colunas(94, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.NMo) Else Colunas(94, 1) = ""
                Colunas(95, 0) = "Indea=" : If (_PRODUTO.Indea IsNot Nothing) Then Colunas(95, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Indea) Else Colunas(95, 1) = ""
                Colunas(96, 0) = "Serie=" : If (_PRODUTO.Serie IsNot Nothing) Then Colunas(96, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Serie) Else Colunas(96, 1) = ""
                ' Fator always gets "" and no parameter. It is never part of the SET list, so this
                ' method never touches its stored value.
                Colunas(97, 0) = "Fator=" : Colunas(97, 1) = ""
                ' TEmb shares the 3-character limit of Tipo and the CST rows.
                Colunas(98, 0) = "TEmb=" : If (_PRODUTO.TEmb.Trim <> "") Then Colunas(98, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.TEmb.Trim, 3)) Else Colunas(98, 1) = ""
                ' T is cut to a single character, so a trimmed "AB" is written as "A".
                Colunas(99, 0) = "T=" : If (_PRODUTO.T.Trim <> "") Then Colunas(99, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.T.Trim, 1)) Else Colunas(99, 1) = ""
                ' Foto keeps up to 150 characters, the same limit as Ref.
                Colunas(100, 0) = "Foto=" : If (_PRODUTO.Foto.Trim <> "") Then Colunas(100, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Foto.Trim, 150)) Else Colunas(100, 1) = ""
                Colunas(101, 0) = "Desab=" : If (_PRODUTO.Desab IsNot Nothing) Then Colunas(101, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Desab) Else Colunas(101, 1) = ""
                ' NCM is cut to 8 characters, so a trimmed 10-character value loses its last 2.
                Colunas(102, 0) = "NCM=" : If (_PRODUTO.NCM.Trim <> "") Then Colunas(102, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.NCM.Trim, 8)) Else Colunas(102, 1) = ""
                Colunas(103, 0) = "Implem=" : If (_PRODUTO.Implem IsNot Nothing) Then Colunas(103, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Implem) Else Colunas(103, 1) = ""
                Colunas(104, 0) = "peca=" : If (_PRODUTO.peca IsNot Nothing) Then Colunas(104, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.peca) Else Colunas(104, 1) = ""
                Colunas(105, 0) = "imobil=" : If (_PRODUTO.imobil IsNot Nothing) Then Colunas(105, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.imobil) Else Colunas(105, 1) = ""
                Colunas(106, 0) = "Insumo=" : If (_PRODUTO.Insumo IsNot Nothing) Then Colunas(106, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Insumo) Else Colunas(106, 1) = ""
                ' The four rows from CSTFE to CSTIPI all use the 3-character limit and the same
                ' trimmed-text test as the rows above.
                Colunas(107, 0) = "CSTFE=" : If (_PRODUTO.CSTFE.Trim <> "") Then Colunas(107, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CSTFE.Trim, 3)) Else Colunas(107, 1) = ""
                Colunas(108, 0) = "CSTPIS=" : If (_PRODUTO.CSTPIS.Trim <> "") Then Colunas(108, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CSTPIS.Trim, 3)) Else Colunas(108, 1) = ""
                Colunas(109, 0) = "CSTCOFINS=" : If (_PRODUTO.CSTCOFINS.Trim <> "") Then Colunas(109, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CSTCOFINS.Trim, 3)) Else Colunas(109, 1) = ""
                Colunas(110, 0) = "CSTIPI=" : If (_PRODUTO.CSTIPI.Trim <> "") Then Colunas(110, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CSTIPI.Trim, 3)) Else Colunas(110, 1) = ""
                ' Rows 111 to 114 come just before CProd, so their parameters are the last ones
                ' added ahead of CProd's SET and WHERE values.
                Colunas(111, 0) = "ALIQ_ICMS_EXT=" : If (_PRODUTO.ALIQ_ICMS_EXT IsNot Nothing) Then Colunas(111, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ALIQ_ICMS_EXT) Else Colunas(111, 1) = ""
                Colunas(112, 0) = "ALIQ_ICMS_IPI=" : If (_PRODUTO.ALIQ_ICMS_IPI IsNot Nothing) Then Colunas(112, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ALIQ_ICMS_IPI) Else Colunas(112, 1) = ""
                Colunas(113, 0) = "BCICMS_INT=" : If (_PRODUTO.BCICMS_INT IsNot Nothing) Then Colunas(113, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.BCICMS_INT) Else Colunas(113, 1) = ""
                Colunas(114, 0) = "BCICMS_EXT=" : If (_PRODUTO.BCICMS_EXT IsNot Nothing) Then Colunas(114, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.BCICMS_EXT) Else Colunas(114, 1) = ""
                ' CProd is written in the SET list here and bound again for the WHERE clause
                ' below. A filled-in CProd therefore takes two parameters, this one first.
                Colunas(115, 0) = "CProd=" : If (_PRODUTO.CProd IsNot Nothing) Then Colunas(115, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CProd) Else Colunas(115, 1) = ""

                ' Joins every row marked "?" as "Column=?," in index order; rows marked "" add
                ' nothing and have no parameter.
                For iColunas = 0 To 116
                    ' Visits all 117 rows, 0 to 116, and appends name and marker followed by a
                    ' comma. For example, if only CGru and Venda are filled, the result is
                    ' "CGru=?,Venda=?," at 15 characters, and the rows between them add nothing.
                    If (Colunas(iColunas, 1) <> "") Then sColunas = sColunas & Colunas(iColunas, 0) & Colunas(iColunas, 1) & ","
                Next
                ' Strips the final comma. Example: "CGru=?,NProd=?," has length 15, k is 14, and
                ' Left keeps "CGru=?,NProd=?". If nothing was filled in, sColunas stays "" and
                ' nothing is cut.
                Dim k As Integer = sColunas.ToString.Length - 1
                ' k is computed before this test, so on an empty list it is -1. It is used only
                ' when the last character is a comma, so an empty list passes through unchanged.
                If Extencao.ExtencaoSolar.Right(sColunas, 1) = "," Then
                    sColunas = Extencao.ExtencaoSolar.Left(sColunas, k)
                End If

                ' The SET list is empty only when CProd and every other member are empty. The text
                ' is then "UPDATE PRODUTO SET  Where CProd=?", which cannot execute, and the error
                ' goes through the rollback below.
                strSQL = "UPDATE PRODUTO SET " & sColunas & " Where CProd=?"
                ' Added after all SET parameters because its "?" is the last one in the text.
                .Parameters.AddWithValue("?", _PRODUTO.CProd)

                ' Worked case: with only NProd and CProd filled, rows 6 and 115 are marked. The
                ' text is "UPDATE PRODUTO SET NProd=?,CProd=? Where CProd=?", and the parameters
                ' in order are NProd, CProd and CProd: three values for three placeholders.
                .CommandText = strSQL
                ' The command must carry the pending transaction; ADO.NET refuses to run a command
                ' on a connection whose local transaction is not assigned to it.
                .Transaction = _transacao
                ' Any error the provider raises here skips Commit and goes to the Catch block. The
                ' row count this call returns is discarded.
                .ExecuteNonQuery()
                ' Reached only on success; on failure the parameters go away with the disposed
                ' command.
                .Parameters.Clear()
            End With
            ' Commit happens only after the statement has returned without error.
            _transacao.Commit()
            ' Set only after Commit has returned without error.
            r = True
            ' Returning from inside Try still runs the Finally block first, so the transaction is
            ' disposed and the connection closed before the caller receives True.
            Return r
        Catch ex As Exception
            ' Undoes the UPDATE before the error leaves the method.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            ' Callers receive a plain Exception carrying only the message text. The original
            ' exception type is not passed on, so callers must catch Exception rather than a
            ' provider-specific type.
            Throw New Exception(ex.Message)
        Finally
            ' Runs on both paths, after Commit or Rollback, and releases the transaction.
            If Not _transacao Is Nothing Then
                ' Dispose follows whichever of Commit or Rollback ran. Clearing the field on the
                ' next line leaves the instance holding no transaction once the call ends.
                _transacao.Dispose()
                _transacao = Nothing
            End If
            ' Ends this instance's only command; see the note on the Command field.
            If Not Command Is Nothing Then
                ' Trace of a second call on the same instance: Conectar and BeginTransaction
                ' succeed, then the first use of Command throws because it is Nothing. The Catch
                ' rolls back that new transaction, and this test skips the dispose because Command
                ' is already Nothing.
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' Closes the connection on every path, including after an exception.
            Conexao.Desconectar()
        End Try

    End Function

    ''' <summary>
    ''' Same steps and same column list as AlterarProduto; only the execute is awaited. A change to
    ''' columns, lengths or order must be made in both methods, or the two will write different
    ''' columns. Connecting and starting the transaction still run synchronously, before the first
    ''' await.
    ''' </summary>
    Public Async Function AlterarProdutoAsync() As Task(Of Boolean)

        ' As in AlterarProduto, r becomes True only after Commit. A failure makes the returned
        ' Task fault instead of completing with False.
        Dim r As Boolean = False
        Try
            ' Conectar runs on the caller's thread before any await. If it throws, the Async
            ' Function still returns a Task, which completes faulted after the Catch and Finally
            ' blocks below have run.
            Conexao.Conectar()
            ' The transaction begins before any column row is read. A Nothing text member further
            ' down therefore rolls back a transaction that has not yet written anything.
            _transacao = Conexao.connection.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
            ' Same connection binding as in AlterarProduto: the command, the transaction and
            ' Desconectar all go through Conexao.connection.
            Command.Connection = Conexao.connection
            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim strSQL As String = ""
                ' Same 117-row table of name and marker pairs as in AlterarProduto, with row 116
                ' never filled.
                Dim Colunas(116, 1) As Object
                Dim iColunas As Integer = 0
                ' Holds the joined SET list and is declared as Object, as in the blocking method.
                Dim sColunas As Object = ""
                Dim sValores As Object = ""

                ' The positional rule from the blocking method holds here too: each row marked "?"
                ' adds its parameter in index order.
                Colunas(0, 0) = "CGru=" : If (_PRODUTO.CGru IsNot Nothing) Then Colunas(0, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CGru) Else Colunas(0, 1) = ""
                Colunas(1, 0) = "CSub=" : If (_PRODUTO.CSub IsNot Nothing) Then Colunas(1, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CSub) Else Colunas(1, 1) = ""
                Colunas(2, 0) = "CSec=" : If (_PRODUTO.CSec IsNot Nothing) Then Colunas(2, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CSec) Else Colunas(2, 1) = ""
                ' Tipo keeps its 3-character limit here. Every limit in this method matches the
                ' limit on the same row in AlterarProduto, for example NProd at 255 and Un at 2.
                Colunas(3, 0) = "Tipo=" : If (_PRODUTO.Tipo.Trim <> "") Then Colunas(3, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Tipo.Trim, 3)) Else Colunas(3, 1) = ""
                Colunas(4, 0) = "ORIG_MERC=" : If (_PRODUTO.ORIG_MERC IsNot Nothing) Then Colunas(4, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ORIG_MERC) Else Colunas(4, 1) = ""
                Colunas(5, 0) = "CprodForn=" : If (_PRODUTO.CprodForn.Trim <> "") Then Colunas(5, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CprodForn.Trim, 50)) Else Colunas(5, 1) = ""
                ' A Nothing text member such as NProd throws at Trim here, before the await. The
                ' caller sees that error only when it awaits the returned Task.
                Colunas(6, 0) = "NProd=" : If (_PRODUTO.NProd.Trim <> "") Then Colunas(6, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.NProd.Trim, 255)) Else Colunas(6, 1) = ""
                Colunas(7, 0) = "Un=" : If (_PRODUTO.Un.Trim <> "") Then Colunas(7, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Un.Trim, 2)) Else Colunas(7, 1) = ""
                Colunas(8, 0) = "Ref=" : If (_PRODUTO.Ref.Trim <> "") Then Colunas(8, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Ref.Trim, 150)) Else Colunas(8, 1) = ""
                Colunas(9, 0) = "Original=" : If (_PRODUTO.Original.Trim <> "") Then Colunas(9, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Original.Trim, 250)) Else Colunas(9, 1) = ""
                Colunas(10, 0) = "Marca=" : If (_PRODUTO.Marca.Trim <> "") Then Colunas(10, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Marca.Trim, 20)) Else Colunas(10, 1) = ""
                Colunas(11, 0) = "Fisico=" : If (_PRODUTO.Fisico IsNot Nothing) Then Colunas(11, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Fisico) Else Colunas(11, 1) = ""
                Colunas(12, 0) = "Fiscal=" : If (_PRODUTO.Fiscal IsNot Nothing) Then Colunas(12, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Fiscal) Else Colunas(12, 1) = ""
                Colunas(13, 0) = "FisicoP=" : If (_PRODUTO.FisicoP IsNot Nothing) Then Colunas(13, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.FisicoP) Else Colunas(13, 1) = ""
                Colunas(14, 0) = "FiscalP=" : If (_PRODUTO.FiscalP IsNot Nothing) Then Colunas(14, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.FiscalP) Else Colunas(14, 1) = ""
                Colunas(15, 0) = "Reserva=" : If (_PRODUTO.Reserva IsNot Nothing) Then Colunas(15, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Reserva) Else Colunas(15, 1) = ""
                Colunas(16, 0) = "Fabrica=" : If (_PRODUTO.Fabrica IsNot Nothing) Then Colunas(16, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Fabrica) Else Colunas(16, 1) = ""
                Colunas(17, 0) = "ADescC=" : If (_PRODUTO.ADescC IsNot Nothing) Then Colunas(17, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ADescC) Else Colunas(17, 1) = ""
                Colunas(18, 0) = "AICMSC=" : If (_PRODUTO.AICMSC IsNot Nothing) Then Colunas(18, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AICMSC) Else Colunas(18, 1) = ""
                Colunas(19, 0) = "AFrete=" : If (_PRODUTO.AFrete IsNot Nothing) Then Colunas(19, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AFrete) Else Colunas(19, 1) = ""
                Colunas(20, 0) = "AIPI=" : If (_PRODUTO.AIPI IsNot Nothing) Then Colunas(20, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AIPI) Else Colunas(20, 1) = ""
                Colunas(21, 0) = "AOutro=" : If (_PRODUTO.AOutro IsNot Nothing) Then Colunas(21, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AOutro) Else Colunas(21, 1) = ""
                Colunas(22, 0) = "FabIPI=" : If (_PRODUTO.FabIPI IsNot Nothing) Then Colunas(22, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.FabIPI) Else Colunas(22, 1) = ""
                Colunas(23, 0) = "CMC=" : If (_PRODUTO.CMC IsNot Nothing) Then Colunas(23, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CMC) Else Colunas(23, 1) = ""
                Colunas(24, 0) = "AICMSD=" : If (_PRODUTO.AICMSD IsNot Nothing) Then Colunas(24, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AICMSD) Else Colunas(24, 1) = ""
                Colunas(25, 0) = "CMV=" : If (_PRODUTO.CMV IsNot Nothing) Then Colunas(25, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CMV) Else Colunas(25, 1) = ""
                Colunas(26, 0) = "ALucro=" : If (_PRODUTO.ALucro IsNot Nothing) Then Colunas(26, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ALucro) Else Colunas(26, 1) = ""
                Colunas(27, 0) = "Venda=" : If (_PRODUTO.Venda IsNot Nothing) Then Colunas(27, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Venda) Else Colunas(27, 1) = ""
                Colunas(28, 0) = "VVista=" : If (_PRODUTO.VVista IsNot Nothing) Then Colunas(28, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.VVista) Else Colunas(28, 1) = ""
                Colunas(29, 0) = "VMinimo=" : If (_PRODUTO.VMinimo IsNot Nothing) Then Colunas(29, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.VMinimo) Else Colunas(29, 1) = ""
                Colunas(30, 0) = "ADescV=" : If (_PRODUTO.ADescV IsNot Nothing) Then Colunas(30, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ADescV) Else Colunas(30, 1) = ""
                Colunas(31, 0) = "QMaximo=" : If (_PRODUTO.QMaximo IsNot Nothing) Then Colunas(31, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.QMaximo) Else Colunas(31, 1) = ""
                Colunas(32, 0) = "QMinimo=" : If (_PRODUTO.QMinimo IsNot Nothing) Then Colunas(32, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.QMinimo) Else Colunas(32, 1) = ""
                Colunas(33, 0) = "QEmb=" : If (_PRODUTO.QEmb IsNot Nothing) Then Colunas(33, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.QEmb) Else Colunas(33, 1) = ""
                ' [Local] keeps its brackets here as well, as does [Comp] at row 43.
                Colunas(34, 0) = "[Local]=" : If (_PRODUTO.Local.Trim <> "") Then Colunas(34, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Local.Trim, 20)) Else Colunas(34, 1) = ""
                Colunas(35, 0) = "AComis=" : If (_PRODUTO.AComis IsNot Nothing) Then Colunas(35, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AComis) Else Colunas(35, 1) = ""
                Colunas(36, 0) = "AISS=" : If (_PRODUTO.AISS IsNot Nothing) Then Colunas(36, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AISS) Else Colunas(36, 1) = ""
                Colunas(37, 0) = "ASTrib=" : If (_PRODUTO.ASTrib IsNot Nothing) Then Colunas(37, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ASTrib) Else Colunas(37, 1) = ""
                Colunas(38, 0) = "ClFisc=" : If (_PRODUTO.ClFisc.Trim <> "") Then Colunas(38, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.ClFisc.Trim, 13)) Else Colunas(38, 1) = ""
                ' Obs is again trimmed only, with no length cut.
                Colunas(39, 0) = "Obs=" : If (_PRODUTO.Obs.Trim <> "") Then Colunas(39, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Obs.Trim) Else Colunas(39, 1) = ""
                Colunas(40, 0) = "CBarra=" : If (_PRODUTO.CBarra.Trim <> "") Then Colunas(40, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CBarra.Trim, 13)) Else Colunas(40, 1) = ""
                Colunas(41, 0) = "Bitola=" : If (_PRODUTO.Bitola.Trim <> "") Then Colunas(41, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Bitola.Trim, 20)) Else Colunas(41, 1) = ""
                ' DVenc and the five dates from row 53 use IsDate as in the blocking method, so
                ' Nothing, or text IsDate rejects, leaves those columns unchanged.
                Colunas(42, 0) = "DVenc=" : If (IsDate(_PRODUTO.DVenc)) Then Colunas(42, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DVenc) Else Colunas(42, 1) = ""
                Colunas(43, 0) = "[Comp]=" : If (_PRODUTO.Comp.Trim <> "") Then Colunas(43, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Comp.Trim, 10)) Else Colunas(43, 1) = ""
                Colunas(44, 0) = "Larg=" : If (_PRODUTO.Larg.Trim <> "") Then Colunas(44, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Larg.Trim, 10)) Else Colunas(44, 1) = ""
                Colunas(45, 0) = "Espe=" : If (_PRODUTO.Espe.Trim <> "") Then Colunas(45, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Espe.Trim, 50)) Else Colunas(45, 1) = ""
                Colunas(46, 0) = "MPreco=" : If (_PRODUTO.MPreco IsNot Nothing) Then Colunas(46, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.MPreco) Else Colunas(46, 1) = ""
                Colunas(47, 0) = "NEstoque=" : If (_PRODUTO.NEstoque IsNot Nothing) Then Colunas(47, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.NEstoque) Else Colunas(47, 1) = ""
                Colunas(48, 0) = "NHabil=" : If (_PRODUTO.NHabil IsNot Nothing) Then Colunas(48, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.NHabil) Else Colunas(48, 1) = ""
                Colunas(49, 0) = "MCF=" : If (_PRODUTO.MCF IsNot Nothing) Then Colunas(49, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.MCF) Else Colunas(49, 1) = ""
                Colunas(50, 0) = "APromo=" : If (_PRODUTO.APromo IsNot Nothing) Then Colunas(50, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.APromo) Else Colunas(50, 1) = ""
                Colunas(51, 0) = "Promo=" : If (_PRODUTO.Promo IsNot Nothing) Then Colunas(51, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Promo) Else Colunas(51, 1) = ""
                Colunas(52, 0) = "VPromo=" : If (_PRODUTO.VPromo IsNot Nothing) Then Colunas(52, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.VPromo) Else Colunas(52, 1) = ""
                Colunas(53, 0) = "DPromo=" : If (IsDate(_PRODUTO.DPromo)) Then Colunas(53, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DPromo) Else Colunas(53, 1) = ""
                Colunas(54, 0) = "DCad=" : If (IsDate(_PRODUTO.DCad)) Then Colunas(54, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DCad) Else Colunas(54, 1) = ""
                Colunas(55, 0) = "DUReaj=" : If (IsDate(_PRODUTO.DUReaj)) Then Colunas(55, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DUReaj) Else Colunas(55, 1) = ""
                Colunas(56, 0) = "DUCom=" : If (IsDate(_PRODUTO.DUCom)) Then Colunas(56, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DUCom) Else Colunas(56, 1) = ""
                Colunas(57, 0) = "DUVen=" : If (IsDate(_PRODUTO.DUVen)) Then Colunas(57, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.DUVen) Else Colunas(57, 1) = ""
                Colunas(58, 0) = "AEspec=" : If (_PRODUTO.AEspec IsNot Nothing) Then Colunas(58, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AEspec) Else Colunas(58, 1) = ""
                Colunas(59, 0) = "UFabrica=" : If (_PRODUTO.UFabrica IsNot Nothing) Then Colunas(59, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UFabrica) Else Colunas(59, 1) = ""
                Colunas(60, 0) = "UADesc=" : If (_PRODUTO.UADesc IsNot Nothing) Then Colunas(60, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UADesc) Else Colunas(60, 1) = ""
                Colunas(61, 0) = "UAFrete=" : If (_PRODUTO.UAFrete IsNot Nothing) Then Colunas(61, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UAFrete) Else Colunas(61, 1) = ""
                Colunas(62, 0) = "UAIPI=" : If (_PRODUTO.UAIPI IsNot Nothing) Then Colunas(62, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UAIPI) Else Colunas(62, 1) = ""
                Colunas(63, 0) = "UFabIPI=" : If (_PRODUTO.UFabIPI IsNot Nothing) Then Colunas(63, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UFabIPI) Else Colunas(63, 1) = ""
                Colunas(64, 0) = "UCMC=" : If (_PRODUTO.UCMC IsNot Nothing) Then Colunas(64, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UCMC) Else Colunas(64, 1) = ""
                Colunas(65, 0) = "UCMV=" : If (_PRODUTO.UCMV IsNot Nothing) Then Colunas(65, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UCMV) Else Colunas(65, 1) = ""
                Colunas(66, 0) = "UALucro=" : If (_PRODUTO.UALucro IsNot Nothing) Then Colunas(66, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UALucro) Else Colunas(66, 1) = ""
                Colunas(67, 0) = "UVVista=" : If (_PRODUTO.UVVista IsNot Nothing) Then Colunas(67, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UVVista) Else Colunas(67, 1) = ""
                Colunas(68, 0) = "UVenda=" : If (_PRODUTO.UVenda IsNot Nothing) Then Colunas(68, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UVenda) Else Colunas(68, 1) = ""
                Colunas(69, 0) = "UMED=" : If (_PRODUTO.UMED IsNot Nothing) Then Colunas(69, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.UMED) Else Colunas(69, 1) = ""
                Colunas(70, 0) = "CPerc=" : If (_PRODUTO.CPerc IsNot Nothing) Then Colunas(70, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CPerc) Else Colunas(70, 1) = ""
                Colunas(71, 0) = "CCliFor=" : If (_PRODUTO.CCliFor IsNot Nothing) Then Colunas(71, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CCliFor) Else Colunas(71, 1) = ""
                Colunas(72, 0) = "Lote=" : If (_PRODUTO.Lote IsNot Nothing) Then Colunas(72, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Lote) Else Colunas(72, 1) = ""
                ' CST and UNC use limits of 3 and 2, as in AlterarProduto.
                Colunas(73, 0) = "CST=" : If (_PRODUTO.CST.Trim <> "") Then Colunas(73, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CST.Trim, 3)) Else Colunas(73, 1) = ""
                Colunas(74, 0) = "UNC=" : If (_PRODUTO.UNC.Trim <> "") Then Colunas(74, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.UNC.Trim, 2)) Else Colunas(74, 1) = ""
                Colunas(75, 0) = "FabFisc=" : If (_PRODUTO.FabFisc IsNot Nothing) Then Colunas(75, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.FabFisc) Else Colunas(75, 1) = ""
                Colunas(76, 0) = "Depos=" : If (_PRODUTO.Depos IsNot Nothing) Then Colunas(76, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Depos) Else Colunas(76, 1) = ""
                Colunas(77, 0) = "Consig=" : If (_PRODUTO.Consig IsNot Nothing) Then Colunas(77, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Consig) Else Colunas(77, 1) = ""
                Colunas(78, 0) = "Empres=" : If (_PRODUTO.Empres IsNot Nothing) Then Colunas(78, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Empres) Else Colunas(78, 1) = ""
                Colunas(79, 0) = "RETVD=" : If (_PRODUTO.RETVD.Trim <> "") Then Colunas(79, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.RETVD.Trim, 7)) Else Colunas(79, 1) = ""
                Colunas(80, 0) = "RetVN=" : If (_PRODUTO.RetVN IsNot Nothing) Then Colunas(80, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.RetVN) Else Colunas(80, 1) = ""
                Colunas(81, 0) = "AVenda=" : If (_PRODUTO.AVenda IsNot Nothing) Then Colunas(81, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AVenda) Else Colunas(81, 1) = ""
                Colunas(82, 0) = "AVVista=" : If (_PRODUTO.AVVista IsNot Nothing) Then Colunas(82, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AVVista) Else Colunas(82, 1) = ""
                Colunas(83, 0) = "AVMinimo=" : If (_PRODUTO.AVMinimo IsNot Nothing) Then Colunas(83, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AVMinimo) Else Colunas(83, 1) = ""
                Colunas(84, 0) = "AVPromo=" : If (_PRODUTO.AVPromo IsNot Nothing) Then Colunas(84, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AVPromo) Else Colunas(84, 1) = ""
                Colunas(85, 0) = "Lock=" : If (_PRODUTO.Lock IsNot Nothing) Then Colunas(85, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Lock) Else Colunas(85, 1) = ""
                Colunas(86, 0) = "Grade=" : If (_PRODUTO.Grade IsNot Nothing) Then Colunas(86, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Grade) Else Colunas(86, 1) = ""
                Colunas(87, 0) = "ART=" : If (_PRODUTO.ART IsNot Nothing) Then Colunas(87, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ART) Else Colunas(87, 1) = ""
                Colunas(88, 0) = "AICMSDST=" : If (_PRODUTO.AICMSDST IsNot Nothing) Then Colunas(88, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AICMSDST) Else Colunas(88, 1) = ""
                Colunas(89, 0) = "AST=" : If (_PRODUTO.AST IsNot Nothing) Then Colunas(89, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AST) Else Colunas(89, 1) = ""
                Colunas(90, 0) = "AComisAP=" : If (_PRODUTO.AComisAP IsNot Nothing) Then Colunas(90, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AComisAP) Else Colunas(90, 1) = ""
                Colunas(91, 0) = "AComisAV=" : If (_PRODUTO.AComisAV IsNot Nothing) Then Colunas(91, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AComisAV) Else Colunas(91, 1) = ""
                Colunas(92, 0) = "AFx=" : If (_PRODUTO.AFx IsNot Nothing) Then Colunas(92, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AFx) Else Colunas(92, 1) = ""
                Colunas(93, 0) = "AIF=" : If (_PRODUTO.AIF IsNot Nothing) Then Colunas(93, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.AIF) Else Colunas(93, 1) = ""
                Colunas(94, 0) = "NMo=" : If (_PRODUTO.NMo IsNot Nothing) Then Colunas(94, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.NMo) Else Colunas(94, 1) = ""
                Colunas(95, 0) = "Indea=" : If (_PRODUTO.Indea IsNot Nothing) Then Colunas(95, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Indea) Else Colunas(95, 1) = ""
                Colunas(96, 0) = "Serie=" : If (_PRODUTO.Serie IsNot Nothing) Then Colunas(96, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Serie) Else Colunas(96, 1) = ""
                ' Fator again gets no marker and no parameter, so neither method ever writes it.
                Colunas(97, 0) = "Fator=" : Colunas(97, 1) = ""
                Colunas(98, 0) = "TEmb=" : If (_PRODUTO.TEmb.Trim <> "") Then Colunas(98, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.TEmb.Trim, 3)) Else Colunas(98, 1) = ""
                ' T is cut to one character here as well.
                Colunas(99, 0) = "T=" : If (_PRODUTO.T.Trim <> "") Then Colunas(99, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.T.Trim, 1)) Else Colunas(99, 1) = ""
                Colunas(100, 0) = "Foto=" : If (_PRODUTO.Foto.Trim <> "") Then Colunas(100, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.Foto.Trim, 150)) Else Colunas(100, 1) = ""
                Colunas(101, 0) = "Desab=" : If (_PRODUTO.Desab IsNot Nothing) Then Colunas(101, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Desab) Else Colunas(101, 1) = ""
                Colunas(102, 0) = "NCM=" : If (_PRODUTO.NCM.Trim <> "") Then Colunas(102, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.NCM.Trim, 8)) Else Colunas(102, 1) = ""
                Colunas(103, 0) = "Implem=" : If (_PRODUTO.Implem IsNot Nothing) Then Colunas(103, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Implem) Else Colunas(103, 1) = ""
                Colunas(104, 0) = "peca=" : If (_PRODUTO.peca IsNot Nothing) Then Colunas(104, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.peca) Else Colunas(104, 1) = ""
                Colunas(105, 0) = "imobil=" : If (_PRODUTO.imobil IsNot Nothing) Then Colunas(105, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.imobil) Else Colunas(105, 1) = ""
                Colunas(106, 0) = "Insumo=" : If (_PRODUTO.Insumo IsNot Nothing) Then Colunas(106, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.Insumo) Else Colunas(106, 1) = ""
                ' The four CST rows from CSTFE to CSTIPI keep the 3-character limit.
                Colunas(107, 0) = "CSTFE=" : If (_PRODUTO.CSTFE.Trim <> "") Then Colunas(107, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CSTFE.Trim, 3)) Else Colunas(107, 1) = ""
                Colunas(108, 0) = "CSTPIS=" : If (_PRODUTO.CSTPIS.Trim <> "") Then Colunas(108, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CSTPIS.Trim, 3)) Else Colunas(108, 1) = ""
                Colunas(109, 0) = "CSTCOFINS=" : If (_PRODUTO.CSTCOFINS.Trim <> "") Then Colunas(109, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CSTCOFINS.Trim, 3)) Else Colunas(109, 1) = ""
                Colunas(110, 0) = "CSTIPI=" : If (_PRODUTO.CSTIPI.Trim <> "") Then Colunas(110, 1) = "?" : .Parameters.AddWithValue("?", Extencao.ExtencaoSolar.Left(_PRODUTO.CSTIPI.Trim, 3)) Else Colunas(110, 1) = ""
                Colunas(111, 0) = "ALIQ_ICMS_EXT=" : If (_PRODUTO.ALIQ_ICMS_EXT IsNot Nothing) Then Colunas(111, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ALIQ_ICMS_EXT) Else Colunas(111, 1) = ""
                Colunas(112, 0) = "ALIQ_ICMS_IPI=" : If (_PRODUTO.ALIQ_ICMS_IPI IsNot Nothing) Then Colunas(112, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.ALIQ_ICMS_IPI) Else Colunas(112, 1) = ""
                Colunas(113, 0) = "BCICMS_INT=" : If (_PRODUTO.BCICMS_INT IsNot Nothing) Then Colunas(113, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.BCICMS_INT) Else Colunas(113, 1) = ""
                ' BCICMS_EXT is the last row before CProd, matching the row order in
                ' AlterarProduto, so the parameter order of both methods stays the same.
                Colunas(114, 0) = "BCICMS_EXT=" : If (_PRODUTO.BCICMS_EXT IsNot Nothing) Then Colunas(114, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.BCICMS_EXT) Else Colunas(114, 1) = ""
                ' As in AlterarProduto, a filled-in CProd is bound here and again for the WHERE
                ' clause.
                Colunas(115, 0) = "CProd=" : If (_PRODUTO.CProd IsNot Nothing) Then Colunas(115, 1) = "?" : .Parameters.AddWithValue("?", _PRODUTO.CProd) Else Colunas(115, 1) = ""

                ' Builds the SET list exactly as in AlterarProduto; see the notes there on row 116
                ' and the trailing comma.
                For iColunas = 0 To 116
                    ' Same join over rows 0 to 116. The placeholders appear in the text in the
                    ' same order in which the parameters were added above.
                    If (Colunas(iColunas, 1) <> "") Then sColunas = sColunas & Colunas(iColunas, 0) & Colunas(iColunas, 1) & ","
                Next
                ' For example, "CGru=?," has length 7, so k is 6 and Left keeps "CGru=?".
                Dim k As Integer = sColunas.ToString.Length - 1
                If Extencao.ExtencaoSolar.Right(sColunas, 1) = "," Then
                    sColunas = Extencao.ExtencaoSolar.Left(sColunas, k)
                End If

                ' Same statement shape as AlterarProduto: the SET list, then a WHERE on CProd.
                strSQL = "UPDATE PRODUTO SET " & sColunas & " Where CProd=?"
                ' Added last so it meets the final "?" in the text.
                .Parameters.AddWithValue("?", _PRODUTO.CProd)

                ' CommandText is set only after the whole parameter list is in place, and the
                ' provider pairs the two by position when the statement runs.
                .CommandText = strSQL
                ' The command is joined to the transaction before the await, so the asynchronous
                ' execute runs inside that transaction.
                .Transaction = _transacao
                ' The Finally block runs only after this await completes, so the transaction and
                ' connection stay open while the statement runs.
                Await .ExecuteNonQueryAsync
                ' Runs only after the awaited execute has finished without error.
                .Parameters.Clear()
            End With
            ' Commit waits for the asynchronous execute to finish. If the execute fails, Commit is
            ' skipped and the Catch block rolls back.
            _transacao.Commit()
            r = True
            ' Return inside Try runs Finally first, so the Task completes with True only after the
            ' connection has been closed.
            Return r
        Catch ex As Exception
            ' Undoes the update. The caller's awaited Task then faults with a plain Exception
            ' carrying only the message.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            ' Disposes the committed or rolled-back transaction, so both methods leave _transacao
            ' as Nothing when they finish.
            If Not _transacao Is Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If
            ' Leaves this instance without a command, so it cannot run a second update of either
            ' kind.
            If Not Command Is Nothing Then
                ' Same teardown as the blocking method. After this Command is Nothing, and any
                ' later call on this instance fails at its first use of Command.
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' Closes the connection only after the awaited execute and the Commit or Rollback are
            ' done, because Finally waits for Try or Catch to finish.
            Conexao.Desconectar()
        End Try

    End Function

End Class
