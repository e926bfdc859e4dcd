/*
 * Executes one caller-supplied SQL statement inside a read-committed transaction on the shared
 * Conexao connection and reports success as true. Any failure rolls back when a transaction was
 * started, then surfaces as a new Exception carrying only the original message. Both methods
 * finish by disposing the transaction and the command and disconnecting, so each instance serves a
 * single call.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Threading.Tasks;
using Loguin.DAL;

namespace GENERIC.DAL
{
    public class AlterarporQueryDao
    {
        private OleDbTransaction _transacao;
        private OleDbCommand Command;

        public AlterarporQueryDao()
        {
            _transacao = null;
            Command = new OleDbCommand();
        }

        /// <summary>
        /// Never returns false: the result is true after commit, and every failure becomes an
        /// exception.
        /// </summary>
        public bool AlterarporQuery(string query)
        {
            try
            {
                Conexao.Conectar();
                _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted);

                //ADICIONADO PARA CADA COMANDO
                Command.Connection = Conexao.connection;
                // CommandType.Text makes the provider treat query as literal SQL rather than a
                // stored procedure or table name.
                Command.CommandType = CommandType.Text;
                Command.CommandText = query;
                Command.Transaction = _transacao;

                Command.ExecuteNonQuery();
                Command.Parameters.Clear();
                _transacao.Commit();
                return true;

            }
            catch (Exception ex)
            {
                // If the connection or transaction could not be opened, the transaction is still
                // null here, so no rollback is attempted and the original error is rethrown.
                if (_transacao != null)
                    _transacao.Rollback();
                // The caller receives a plain Exception holding only ex.Message, without the
                // original exception type or stack.
                throw new Exception(ex.Message);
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
                    Command.Cancel();
                    Command.Dispose();
                    Command = null;
                }
                Conexao.Desconectar();
            }

        }


        /// <summary>
        /// Async counterpart of AlterarporQuery. Awaiting ExecuteNonQueryAsync keeps commit and the
        /// finally cleanup from running until the statement completes.
        /// </summary>
        public async Task<bool> AlterarporQueryAsync(string query)
        {
            try
            {
                Conexao.Conectar();
                _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted);

                //ADICIONADO PARA CADA COMANDO
                Command.Connection = Conexao.connection;
                Command.CommandType = CommandType.Text;
                Command.CommandText = query;
                Command.Transaction = _transacao;

                await Command.ExecuteNonQueryAsync();
                Command.Parameters.Clear();
                _transacao.Commit();
                return true;

            }
            catch (Exception ex)
            {
                if (_transacao != null)
                    _transacao.Rollback();
                throw new Exception(ex.Message);
            }
            finally
            {
                // Nulling the field after disposal keeps the transaction from being disposed a
                // second time by later cleanup on this instance.
                if(_transacao != null)
                {
                    _transacao.Dispose();
                    _transacao = null;
                }
                if (Command != null)
                {
                    Command.Cancel();
                    Command.Dispose();
                    Command = null;
                }
                Conexao.Desconectar();
            }
        }

    }
}
