/*
 * Runs one caller-supplied SQL statement in a read-committed transaction on the shared connection
 * that Conexao opens and closes. Each method connects, begins the transaction, binds the
 * instance's command to it, executes, and then commits or rolls back. The finally block releases
 * the transaction, the command and the connection. The synchronous variant can first ask
 * VerificoSeoCampoExisteDao whether a column exists, and skips the statement when it does.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Threading.Tasks;
using Loguin.DAL;

namespace GENERIC.DAL
{
    public class AlterarTabelaDao
    {
        /// <summary>
        /// Set for each call and cleared in finally, so it is non-null only while a statement is in
        /// progress.
        /// </summary>
        private OleDbTransaction _transacao;
        private OleDbCommand Command;

        public AlterarTabelaDao()
        {
            _transacao = null;
            Command = new OleDbCommand();
        }


        /// <summary>
        /// Returns true when the statement committed, or when CampoExiste is true and strCampo
        /// already exists in strTabela, in which case query is never run. Returns false when
        /// execution failed and was rolled back, and rethrows errors from connecting or beginning
        /// the transaction.
        /// </summary>
        public bool AlterarTabela(string query, bool CampoExiste = false, string strCampo = "", string strTabela = "")
        {
            bool Altreturn = false;

            try
            {
                // Verifico se o campo existe na tabela
                if (CampoExiste) // verifica se existir
                {
                    // A failure inside the existence check is swallowed, and control falls through
                    // to run the statement as if the column were missing.
                    try
                    {
                        VerificoSeoCampoExisteDao verificacao = new VerificoSeoCampoExisteDao();

                        bool Existe = verificacao.CampoExiste(strCampo, strTabela);
                        if (Existe)
                            return true;
                    }
                    catch (Exception ex)
                    {

                    }
                }


                Conexao.Conectar();
                _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted);
                Command.Connection = Conexao.connection;
                {
                    Command.CommandText = query;
                    Command.Transaction = _transacao;

                    // Execution errors are caught here, rolled back and reported as a false
                    // result, so the outer catch sees only failures from connecting or starting
                    // the transaction.
                    try
                    {
                        Command.ExecuteNonQuery();
                        Command.Parameters.Clear();
                        _transacao.Commit();
                        Altreturn = true;
                    }
                    catch (Exception ex)
                    {
                        _transacao.Rollback();

                    }
                }

                return Altreturn;

            }
            catch
            {
                _transacao?.Rollback();
                throw;
            }
            finally
            {
                // Runs on every exit, including the early return above. Because Command is
                // disposed and nulled here, an instance handles one call.
                if (_transacao != null)
                {
                    _transacao.Dispose();
                    _transacao = null;
                }

                if (Command != null)
                {
                    try
                    {
                        Command.Cancel();
                        Command.Dispose();
                        Command = null;
                    }
                    catch (Exception ex)
                    {

                    }
                }
                Conexao.Desconectar();
            }

        }


        /// <summary>
        /// Same flow as AlterarTabela without the column check. Awaiting ExecuteNonQueryAsync
        /// delays commit, cleanup and disconnect until the statement has finished.
        /// </summary>
        public async Task<bool> AlterarTabelaAsync(string query)
        {
            bool Altreturn = false;

            try
            {
                Conexao.Conectar();
                _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted);
                Command.Connection = Conexao.connection;
                Command.CommandText = query;
                Command.Transaction = _transacao;

                try
                {
                    await Command.ExecuteNonQueryAsync();
                    Command.Parameters.Clear();
                    _transacao.Commit();
                    Altreturn = true;
                }
                catch (Exception ex)
                {
                    _transacao.Rollback();

                }


                return Altreturn;

            }
            catch (Exception ex)
            {
                _transacao?.Rollback();
                throw;
            }
            finally
            {
                if (_transacao != null)
                {
                    _transacao.Dispose();
                    _transacao = null;
                }

                if (Command != null)
                {
                    try
                    {
                        Command.Cancel();
                        Command.Dispose();
                        Command = null;
                    }
                    catch (Exception ex)
                    {

                    }
                }
                Conexao.Desconectar();
            }

        }
    }
}
