' Brings the database file at the given path up to the column layout the program expects, by
' running a fixed list of Access SQL statements one after another. Most statements go through
' GENERIC.BLL.AlterarTabelaBo, and one goes through Key.BLL.QueryCriarOuAltearCamposBo. The
' statements widen text columns, change column types, add missing columns, and rewrite stored file
' paths so that 'SOLAR' becomes 'JOIN'. Each statement, or small group of statements, has its own
' Try, so a failing step is skipped and later steps still run, but the exception types each step
' absorbs differ. The form field arrumadados is False while the list runs and turns True only when
' control reaches the end without an exception escaping to the outer handler. The statements run
' in the order listed, so when a column's type is set more than once, the last one that succeeds
' decides its final type.
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports Folha.Comandos.Entidade
Imports Financeiro.BLL
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Comandos.BLL
Imports Comandos.Controler
Imports Financeiro.Controller
Imports Key.BLL
Imports H8.Funcoes
Imports Key.Controler
Imports Cadastro.BLL
Imports Compras.BLL
Imports System.Runtime.Remoting
Imports Vendas.BLL
Imports Extencoes_Solar
Imports System.Security.Principal
Imports Cadastro.Controler
Imports H8.Validacao.CPF
Imports Key.Entidades
Imports StringDeConecao
Imports ACBr.Net.NFe
Imports Folha.BLL
Imports Folha.Controller
Imports MetroFramework
Imports System.Net.Mail
Imports System.IO
Imports Newtonsoft.Json
Imports Solar.Core.ConsultaDocumento
Imports EmailUnidanfe.BLL

Imports StringDeConecao.LinhaDeConexao
Imports TellaRia
Imports System.Net.Http
Imports GENERIC.BLL
Imports Ionic.Zip

Partial Public Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm


    ''' <summary>
    ''' Takes the full path of the database file and returns nothing. The only outcome a caller can
    ''' read is the arrumadados flag, because none of the Boolean results returned by the calls
    ''' below are examined.
    ''' </summary>
    Sub ArrumarCampos(bancodedados As String)

        ' This outer Try receives any exception that a step's own handlers do not catch. Once that
        ' happens, every remaining step is skipped, the empty Catch swallows the exception, and
        ' arrumadados stays False.
        Try
            ' Cleared before any work starts, so a run that ends in the outer Catch leaves the
            ' flag False instead of keeping True from an earlier successful call.
            arrumadados = False
            Dim StringCon As String = ""
            ' The connection string is built only when the file exists. If the file is missing,
            ' StringCon stays empty, nothing is passed to LinhaDeConexao, and the statements below
            ' are still attempted.
            If System.IO.File.Exists(bancodedados) Then
                ' The path is appended straight onto Provedor with no separator, so Provedor has
                ' to end exactly where the file name belongs in the connection string.
                StringCon = Provedor & bancodedados
                Dim con As New LinhaDeConexao
                con.ConnectionString(StringCon)
            End If



            ' Declared here but assigned only at the CX_BANCO Venda step near the end, where it
            ' runs one statement through a different business object than the rest.
            Dim qrAlterar As Key.BLL.QueryCriarOuAltearCamposBo

            ' alte is shared by every step. Each block assigns a fresh instance inside its own Try
            ' and releases it afterwards, so no step works with an object left over from a failed
            ' previous step.
            Dim alte As New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' In Access SQL, MEMO is the long-text type, so Ref on PRODUTO is no longer
                ' limited to a fixed TEXT(n) size. No later step changes this column again.
                Dim newCampos As String = "ALTER TABLE PRODUTO ALTER COLUMN Ref MEMO "
                ' The Catch below is empty, so any failure of this change, such as a missing table
                ' or column, is dropped and the method moves on to the next statement.
                alte.AlterarTabela(newCampos, False)

            Catch ex As Exception
            Finally
                ' Finally releases the object whether the statement succeeded or threw.
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' PRODUTO.Nprod becomes MEMO here, but later steps set PRODUTO.NPROD to TEXT(255).
                ' When those later steps succeed, TEXT(255) is the type the column keeps.
                Dim newCampos As String = "ALTER TABLE PRODUTO ALTER COLUMN Nprod MEMO"
                alte.AlterarTabela(newCampos, False)

            Catch ex As Exception
            Finally
                alte = Nothing
            End Try


            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' Replaces the first 'SOLAR' in CaminProt with 'JOIN' by joining three pieces: the
                ' text before the match, the literal 'JOIN', and the text after the five matched
                ' characters. Example: for 'C:\SOLAR\XML\a.xml' (18 chars), INSTR gives 4.
                ' MID(...,1,3) gives 'C:\'. The tail starts at 4+5=9 and runs 18-4-5+1=10 chars,
                ' giving '\XML\a.xml'. The result is 'C:\JOIN\XML\a.xml'. Rows without 'SOLAR' are
                ' left out by the WHERE clause.
                Dim newCampos As String = "UPDATE VENDA SET VENDA.CaminProt = MID(VENDA.CaminProt, 1, INSTR(VENDA.CaminProt, 'SOLAR') - 1 ) + 'JOIN' + MID(VENDA.CaminProt,INSTR(VENDA.CaminProt, 'SOLAR')+ LEN('SOLAR'),LEN(VENDA.CaminProt) - INSTR(VENDA.CaminProt, 'SOLAR')- LEN('SOLAR') + 1)  WHERE INSTR(VENDA.CaminProt, 'SOLAR') > 0 AND VENDA.CaminProt <> ''"
                ' The first run changes only one occurrence in each matching row.
                alte.AlterarTabela(newCampos, False)

                ' The same UPDATE runs a second time on a fresh object. Any row that still
                ' contains 'SOLAR' matches the WHERE again and has its next occurrence replaced:
                ' 'C:\SOLAR\SOLAR\x' becomes 'C:\JOIN\SOLAR\x' after the first run and
                ' 'C:\JOIN\JOIN\x' after this one. 'JOIN' never contains 'SOLAR', so a replaced
                ' spot is not matched again, and a third occurrence would remain.
                alte = New GENERIC.BLL.AlterarTabelaBo
                alte.AlterarTabela(newCampos, False)

            Catch ex As Exception
            Finally
                alte = Nothing
            End Try

            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' Applies the same first-occurrence 'SOLAR' to 'JOIN' rewrite to ENTRADA.DAR, and
                ' again runs it twice to cover a second occurrence.
                Dim newCampos As String = "UPDATE ENTRADA SET ENTRADA.DAR = MID(ENTRADA.DAR, 1, INSTR(ENTRADA.DAR, 'SOLAR') - 1 ) + 'JOIN' + MID(ENTRADA.DAR,INSTR(ENTRADA.DAR, 'SOLAR')+ LEN('SOLAR'),LEN(ENTRADA.DAR) - INSTR(ENTRADA.DAR, 'SOLAR')- LEN('SOLAR') + 1)  WHERE INSTR(ENTRADA.DAR, 'SOLAR') > 0 AND ENTRADA.DAR <> ''"
                alte.AlterarTabela(newCampos, False)

                alte = New GENERIC.BLL.AlterarTabelaBo
                alte.AlterarTabela(newCampos, False)

            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' Applies the same two-pass rewrite to the path stored in CTE.CaminhoCTe.
                Dim newCampos As String = "UPDATE CTE SET CTE.CaminhoCTe = MID(CTE.CaminhoCTe, 1, INSTR(CTE.CaminhoCTe, 'SOLAR') - 1 ) + 'JOIN' + MID(CTE.CaminhoCTe,INSTR(CTE.CaminhoCTe, 'SOLAR')+ LEN('SOLAR'),LEN(CTE.CaminhoCTe) - INSTR(CTE.CaminhoCTe, 'SOLAR')- LEN('SOLAR') + 1)  WHERE INSTR(CTE.CaminhoCTe, 'SOLAR') > 0 AND CTE.CaminhoCTe <> ''"
                alte.AlterarTabela(newCampos, False)

                alte = New GENERIC.BLL.AlterarTabelaBo
                alte.AlterarTabela(newCampos, False)

            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' Applies the same two-pass rewrite to MDFE.CaminhoMDFE. Because all four rewrites
                ' share one Exception handler pattern, a failure in one table does not stop the
                ' others.
                Dim newCampos As String = "UPDATE MDFE SET MDFE.CaminhoMDFE = MID(MDFE.CaminhoMDFE, 1, INSTR(MDFE.CaminhoMDFE, 'SOLAR') - 1 ) + 'JOIN' + MID(MDFE.CaminhoMDFE,INSTR(MDFE.CaminhoMDFE, 'SOLAR')+ LEN('SOLAR'),LEN(MDFE.CaminhoMDFE) - INSTR(MDFE.CaminhoMDFE, 'SOLAR')- LEN('SOLAR') + 1)  WHERE INSTR(MDFE.CaminhoMDFE, 'SOLAR') > 0 AND MDFE.CaminhoMDFE <> ''"
                alte.AlterarTabela(newCampos, False)

                alte = New GENERIC.BLL.AlterarTabelaBo
                alte.AlterarTabela(newCampos, False)

            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' ES_PRODUTO gets the same Ref change to MEMO as PRODUTO received above.
                Dim newCampos As String = "ALTER TABLE ES_PRODUTO ALTER COLUMN Ref MEMO "
                alte.AlterarTabela(newCampos, False)

            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' Unlike PRODUTO, no later step changes ES_PRODUTO.Nprod, so MEMO is its final
                ' type when this succeeds.
                Dim newCampos As String = "ALTER TABLE ES_PRODUTO ALTER COLUMN  Nprod MEMO"
                alte.AlterarTabela(newCampos, False)

            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' This begins a run of single-column widenings to TEXT(240) on APAGAR, CX_BANCO,
                ' CX_CAIXA, CX_CHEQUE, CX_PAGAS and CX_RECEBIDAS. Each column has its own Try with
                ' an Exception handler, so a table or column missing from this database only skips
                ' its own statement.
                Dim addcolum As String = "ALTER TABLE APAGAR ALTER COLUMN Origem1 Text(240) "
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE APAGAR ALTER COLUMN  Origem2 Text(240) "
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' APAGAR.Doc is set again to TEXT(240) near the end of the method. When that later
                ' step succeeds, its size is the one that stays.
                Dim addcolum As String = "ALTER TABLE APAGAR ALTER COLUMN  Doc Text(240)"
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_BANCO ALTER COLUMN Origem Text(240) "
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' CX_BANCO.Venda is widened to TEXT(240) here. Later steps only try to ADD a VENDA
                ' column of TEXT(15); an ADD cannot resize a column that already exists, so when
                ' this step succeeds, TEXT(240) remains its size.
                Dim addcolum As String = "ALTER TABLE CX_BANCO ALTER COLUMN  Venda Text(240)"
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_BANCO ALTER COLUMN  Doc Text(240)"
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' CX_CAIXA gets only Origem1 and Doc widened. Columns such as Origem2, which other
                ' tables in this run receive, are not part of this table's list.
                Dim addcolum As String = "ALTER TABLE CX_CAIXA ALTER COLUMN Origem1 Text(240) "
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_CAIXA ALTER COLUMN Doc Text(240)"
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_CHEQUE ALTER COLUMN Venda Text(240) "
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_CHEQUE ALTER COLUMN Doc Text(240)"
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_PAGAS ALTER COLUMN Origem1 Text(240) "
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_PAGAS ALTER COLUMN Origem2 Text(240) "
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_PAGAS ALTER COLUMN Doc Text(240)"
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_RECEBIDAS ALTER COLUMN Origem1 Text(240) "
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_RECEBIDAS ALTER COLUMN Origem2 Text(240) "
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_RECEBIDAS ALTER COLUMN  Doc Text(240)"
                alte.AlterarTabela(addcolum, False)
            Catch ex As Exception
            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim add As String = "ALTER TABLE CLIFOR ALTER COLUMN Suframa TEXT(10)"
                ' From here on, calls pass two extra arguments, a column name and a table name,
                ' together with the statement. The Catch below still takes any Exception.
                alte.AlterarTabela(add, False, "Suframa", "CLIFOR")

            Catch ex As Exception

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim add As String = "ALTER TABLE CLIFOR ALTER COLUMN RC1 Text(255) "
                ' Only AlterarTabelaExceptions is caught here, and there is no Finally, so alte =
                ' Nothing runs only on that failure. Any other exception type escapes to the outer
                ' handler, skips every later step and leaves arrumadados False.
                alte.AlterarTabela(add, False, "Suframa", "CLIFOR")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions

                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim add As String = "ALTER TABLE CLIFOR ALTER COLUMN NConRC1 Text(255)  "
                ' Both AlterarTabelaExceptions2 and AlterarTabelaExceptions are absorbed here. Any
                ' other exception type ends the method through the outer Catch. The same pair of
                ' handlers guards NConRC2 to NConRC4 below.
                alte.AlterarTabela(add, False, "NConRC1", "CLIFOR")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim add As String = "ALTER TABLE CLIFOR ALTER COLUMN  NConRC2 Text(255) "
                alte.AlterarTabela(add, False, "NConRC2", "CLIFOR")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions

            Finally
                alte = Nothing
            End Try

            alte = New GENERIC.BLL.AlterarTabelaBo
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim add As String = "ALTER TABLE CLIFOR ALTER COLUMN  NConRC3 Text(255)  "
                alte.AlterarTabela(add, False, "NConRC3", "CLIFOR")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions

            Finally
                alte = Nothing
            End Try

            alte = New GENERIC.BLL.AlterarTabelaBo
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim add As String = "ALTER TABLE CLIFOR ALTER COLUMN  NConRC4 Text(255) "
                alte.AlterarTabela(add, False, "NConRC4", "CLIFOR")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim add As String = "ALTER TABLE CLIFOR ALTER COLUMN RC2 Text(255) "
                ' This step catches only AlterarTabelaExceptions2, while the RC1, RC3 and RC4
                ' steps catch only AlterarTabelaExceptions. The same kind of failure can therefore
                ' be absorbed at one step and end the whole method at another.
                alte.AlterarTabela(add, False, "Suframa", "CLIFOR")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim add As String = "ALTER TABLE CLIFOR ALTER COLUMN RC3 Text(255) "
                alte.AlterarTabela(add, False, "Suframa", "CLIFOR")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim add As String = "ALTER TABLE CLIFOR ALTER COLUMN RC4 Text(255) "
                alte.AlterarTabela(add, False, "Suframa", "CLIFOR")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' Adds fourteen columns to CX_CAIXA in one statement, and the name passed with it,
                ' CCONTA, is the last column in that list. The identical statement is tried twice
                ' more further down.
                Dim addcolum As String = "ALTER TABLE CX_CAIXA ADD COLUMN SaldoDisponivelEncerramento DOUBLE,SaldoTotalEncerramento DOUBLE, SaldoAbertura DOUBLE, Status Text(50),CUsuario INTEGER,Forma Text(20),Tipo Text(20), CDestino INTEGER,CCx INTEGER, HMOv TEXT(20), DMOv DATE,DComp DATE,DVenc DATE,CCOnta INTEGER "
                ' The returned Boolean is stored in addc but never read, so success or failure
                ' here has no effect on what runs next.
                Dim addc As Boolean = alte.AlterarTabela(addcolum, True, "CCONTA", "CX_CAIXA")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_CHEQUE ADD COLUMN FOTO TEXT(255) "
                ' FOTO and DOCS_VINC are added by separate statements, each in its own Try, so the
                ' outcome of one does not decide whether the other is attempted.
                Dim addc As Boolean = alte.AlterarTabela(addcolum, True, "FOTO", "CX_CHEQUE")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_CHEQUE ADD COLUMN DOCS_VINC TEXT(255) "
                Dim addc As Boolean = alte.AlterarTabela(addcolum, True, "DOCS_VINC", "CX_CHEQUE")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try

            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolum As String = "ALTER TABLE CX_CAIXA ADD COLUMN SaldoDisponivelEncerramento DOUBLE,SaldoTotalEncerramento DOUBLE, SaldoAbertura DOUBLE, Status Text(50),CUsuario INTEGER,Forma Text(20),Tipo Text(20), CDestino INTEGER,CCx INTEGER, HMOv TEXT(20), DMOv DATE,DComp DATE,DVenc DATE,CCOnta INTEGER "
                alte.AlterarTabela(addcolum, True, "CCONTA", "CX_CAIXA")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try


            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo


                ' Adds nine tax-related columns to PRODUTO in one statement, naming the last one,
                ' ORIG_MERC, in the call. The same statement is repeated at two later points in
                ' the method.
                Dim addcolunms As String = "ALTER TABLE PRODUTO ADD COLUMN CSTFE TEXT(3),CSTPIS TEXT(3), CSTCOFINS TEXT(3),CSTIPI TEXT(3),ALIQ_ICMS_EXT DOUBLE,ALIQ_ICMS_IPI DOUBLE,BCICMS_INT DOUBLE, BCICMS_EXT DOUBLE,ORIG_MERC INTEGER "
                alte.AlterarTabela(addcolunms, True, "ORIG_MERC", "PRODUTO")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo


                Dim addcolunms As String = "ALTER TABLE PRODUTO ALTER COLUMN RETVD text(10) "
                ' Sets PRODUTO.RETVD to TEXT(10). The identical statement appears three more times
                ' in this method, each in its own handler.
                alte.AlterarTabela(addcolunms, False, "RETVD", "PRODUTO")


            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try


            Try
                Dim numero As Integer = 1
                Try

                Catch ex As Exception
                    alte = New GENERIC.BLL.AlterarTabelaBo

                    Try
                        alte = New GENERIC.BLL.AlterarTabelaBo


                        Dim addcolunms As String = "ALTER TABLE PRODUTO ALTER COLUMN RETVD text(10) "
                        alte.AlterarTabela(addcolunms, False, "RETVD", "PRODUTO")


                    Catch ex2 As GENERIC.BLL.AlterarTabelaExceptions2

                    Finally
                        alte = Nothing
                    End Try
                End Try
            Catch ex As Exception

            End Try


            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' Adds a MEMO column for XML text to VENDA. The same addition is tried again later
                ' in the method.
                Dim addcolunms As String = "ALTER TABLE VENDA ADD COLUMN XMLString MEMO"
                alte.AlterarTabela(addcolunms, True, "XMLString", "VENDA")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' This ADD COLUMN passes False as the second argument, where the other ADD COLUMN
                ' calls here pass True.
                Dim addcolunms As String = "ALTER TABLE TMP_POS ADD COLUMN CTEC INTEGER "
                alte.AlterarTabela(addcolunms, False, "CTEC", "TMP_POS")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' The TMP_POS NPROD and REF changes to MEMO pass no column or table name, like the
                ' earliest PRODUTO steps.
                Dim addcolunms As String = "ALTER TABLE TMP_POS ALTER COLUMN NPROD MEMO "
                alte.AlterarTabela(addcolunms, False)

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolunms As String = "ALTER TABLE TMP_POS ALTER COLUMN REF MEMO "
                alte.AlterarTabela(addcolunms, False)

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try


            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolunms As String = "ALTER TABLE CX_BANCO ADD COLUMN VENDA TEXT(15) "
                ' This is the first of three attempts to add CX_BANCO.VENDA as TEXT(15). The
                ' attempts are here, through QueryCriarOuAltearCamposBo, and once more after
                ' CX_RECIBO.
                alte.AlterarTabela(addcolunms, True, "VENDA", "CX_BANCO")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' Adds six columns to ENTRADA at once, naming COD_DA, the first of them, in the
                ' call.
                Dim addcolunms As String = "ALTER TABLE ENTRADA ADD COLUMN COD_DA Text(20), UF_DA text(3), DT_VCTO DATE,DT_PGTO DATE, NUM_DA text(200),COD_AUT text(20) "
                alte.AlterarTabela(addcolunms, True, "COD_DA", "ENTRADA")
            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' Adds sixteen columns to ES_PRODUTO, including VICMSST2 and VFRETE2. A later step
                ' adds just those two on their own, which gives them a separate attempt with its
                ' own handler.
                Dim addcolunms As String = "ALTER TABLE ES_PRODUTO ADD COLUMN VIPI DOUBLE,BCIPI DOUBLE,BCICMSST DOUBLE,AICMSST DOUBLE,VICMSST DOUBLE,VICMSST2 DOUBLE,VFRETE2 DOUBLE, VOUTRO DOUBLE,VFRETE DOUBLE, VSEGURO DOUBLE,MI DOUBLE, QTRIB DOUBLE, VUNTRIB DOUBLE,CSTPIS Text(2),CSTCOFINS Text(2),PRBCICMS DOUBLE "
                alte.AlterarTabela(addcolunms, True, "MI", "ES_PRODUTO")
            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo


                Dim addcolunms As String = "ALTER TABLE PRODUTO ALTER COLUMN NPROD TEXT(255) "
                ' The first of two later steps that set PRODUTO.NPROD to TEXT(255), replacing the
                ' MEMO type set at the start of the method.
                alte.AlterarTabela(addcolunms, False, "NPROD", "PRODUTO")


            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolunms As String = "ALTER TABLE ES_PRODUTO ADD COLUMN VICMSST2 DOUBLE,VFRETE2 DOUBLE  "
                ' Adds only the two columns that are also in the larger ES_PRODUTO list above, in
                ' its own Try.
                alte.AlterarTabela(addcolunms, True, "VICMSST2", "ES_PRODUTO")
            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolunms As String = "ALTER TABLE ENTRADA ALTER CTRANS Integer"
                ' Changes ENTRADA.CTRANS to Integer, and only AlterarTabelaExceptions2 is absorbed
                ' if the change fails.
                alte.AlterarTabela(addcolunms, False, "CTRANS", "ENTRADA")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo


            Try
                alte = New GENERIC.BLL.AlterarTabelaBo


                Dim addcolunms As String = "ALTER TABLE PRODUTO ALTER COLUMN RETVD text(10) "
                alte.AlterarTabela(addcolunms, False, "RETVD", "PRODUTO")


            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo


            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim addcolunms As String = "ALTER TABLE PRODUTO ADD COLUMN CSTFE TEXT(3),CSTPIS TEXT(3), CSTCOFINS TEXT(3),CSTIPI TEXT(3),ALIQ_ICMS_EXT DOUBLE,ALIQ_ICMS_IPI DOUBLE,BCICMS_INT DOUBLE, BCICMS_EXT DOUBLE,ORIG_MERC INTEGER "
                alte.AlterarTabela(addcolunms, True, "ORIG_MERC", "PRODUTO")
            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo


            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                ' Turns PRODUTO.OBS into the long-text MEMO type.
                Dim addcolunms As String = "ALTER TABLE PRODUTO ALTER COLUMN OBS MEMO "
                alte.AlterarTabela(addcolunms, False, "MEMO", "PRODUTO")
            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim addcolunms As String = "ALTER TABLE PRODUTO ALTER COLUMN NPROD TEXT(255) "
                ' This is the last step in the method that touches PRODUTO.NPROD, so when it
                ' succeeds TEXT(255) is the column's final type.
                alte.AlterarTabela(addcolunms, False, "NPROD", "PRODUTO")
            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo
                Dim addcolunms As String = "ALTER TABLE PRODUTO ALTER COLUMN RETVD text(10) "
                alte.AlterarTabela(addcolunms, False, "RETVD", "PRODUTO")
            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            Try
                ' Uses a different business object from the other steps, and its Catch takes any
                ' Exception, so nothing raised here can end the method. The Boolean result is not
                ' used.
                qrAlterar = New Key.BLL.QueryCriarOuAltearCamposBo
                Dim addc As Boolean = qrAlterar.CriarouAlterarCamposQuery("ALTER TABLE CX_BANCO ADD COLUMN Venda Text(15)")
            Catch ex As Exception

            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' Adds four numeric columns to CX_RECIBO, naming DESPESAS in the call. The same
                ' statement is tried once more later.
                Dim addcolunms As String = "ALTER TABLE CX_RECIBO ADD COLUMN JUROS DOUBLE,DESPESAS DOUBLE, DESCONTOS DOUBLE,valor1 DOUBLE"
                alte.AlterarTabela(addcolunms, True, "DESPESAS", "CX_RECIBO")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolunms As String = "ALTER TABLE CX_BANCO ADD COLUMN VENDA TEXT(15) "
                alte.AlterarTabela(addcolunms, True, "VENDA", "CX_BANCO")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolunms As String = "ALTER TABLE ENTRADA ALTER COLUMN OBS MEMO "
                ' ENTRADA.OBS becomes MEMO, with True passed as the second argument, the value the
                ' ADD COLUMN steps use.
                alte.AlterarTabela(addcolunms, True, "OBS", "ENTRADA")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolunms As String = "ALTER TABLE CX_CAIXA ADD COLUMN SaldoDisponivelEncerramento DOUBLE,SaldoTotalEncerramento DOUBLE, SaldoAbertura DOUBLE, Status Text(50),CUsuario INTEGER,Forma Text(20),Tipo Text(20), CDestino INTEGER,CCx INTEGER, HMOv TEXT(20), DMOv DATE,DComp DATE,DVenc DATE,CCOnta INTEGER "
                ' This is the third run of the fourteen-column CX_CAIXA addition, again with only
                ' AlterarTabelaExceptions2 absorbed.
                alte.AlterarTabela(addcolunms, True, "CCONTA", "CX_CAIXA")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try

            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolunms As String = "ALTER TABLE VENDA ADD COLUMN XMLString MEMO"
                alte.AlterarTabela(addcolunms, True, "XMLString", "VENDA")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try

            alte = New GENERIC.BLL.AlterarTabelaBo

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo


                Dim addcolunms As String = "ALTER TABLE PRODUTO ADD COLUMN CSTFE TEXT(3),CSTPIS TEXT(3), CSTCOFINS TEXT(3),CSTIPI TEXT(3),ALIQ_ICMS_EXT DOUBLE,ALIQ_ICMS_IPI DOUBLE,BCICMS_INT DOUBLE, BCICMS_EXT DOUBLE,ORIG_MERC INTEGER "
                ' This is the third run of the nine-column PRODUTO addition.
                alte.AlterarTabela(addcolunms, True, "ORIG_MERC", "PRODUTO")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try

            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                Dim addcolunms As String = "ALTER TABLE CX_RECIBO ADD COLUMN JUROS DOUBLE,DESPESAS DOUBLE, DESCONTOS DOUBLE,valor1 DOUBLE"
                alte.AlterarTabela(addcolunms, True, "DESPESAS", "CX_RECIBO")

            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try
            Try
                alte = New GENERIC.BLL.AlterarTabelaBo

                ' AIGPM, IGPM and the APAGAR.DOC widening share one Try and one object, so if an
                ' earlier statement in this group throws, the later ones in it are not attempted.
                ' BIT is the Access Yes/No type.
                Dim addcolunms As String = "ALTER TABLE ARECEBER ADD COLUMN AIGPM DOUBLE "
                alte.AlterarTabela(addcolunms, True, "AIGPM", "ARECEBER")

                addcolunms = "ALTER TABLE ARECEBER ADD COLUMN IGPM BIT "
                alte.AlterarTabela(addcolunms, True, "IGPM", "ARECEBER")
                ' Sets APAGAR.DOC to TEXT(240), the same size as the earlier widening. This later
                ' size is the one that stays when it succeeds.
                addcolunms = "ALTER TABLE APAGAR ALTER COLUMN DOC TEXT(240) "
                alte.AlterarTabela(addcolunms, False, "DOC", "APAGAR")


            Catch ex As GENERIC.BLL.AlterarTabelaExceptions2

            Finally
                alte = Nothing
            End Try

            ' Reached only when no exception escaped to the outer Catch. It does not mean every
            ' statement took effect, because most failures are absorbed silently by each step's
            ' own handler.
            arrumadados = True

        Catch ex As Exception

        End Try


    End Sub
End Class
