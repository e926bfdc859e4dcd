/*
 * Reads through the shared Conexao connection in two ways. One is an existence test that appends a
 * single-parameter WHERE clause to a query. The other is a general query that fills and returns a
 * DataTable. The DataTable methods build an adapter on the instance's command and dispose both
 * before disconnecting, so each instance serves one of those calls. The existence test uses its
 * own local command instead.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Threading.Tasks;
using Loguin.DAL;
using Microsoft.VisualBasic;

namespace GENERIC.DAL
{
    public class ConsultaGenericaDao
    {
        private DataTable Dt;
        private OleDbCommand Command;
        private OleDbDataAdapter da;

        public ConsultaGenericaDao()
        {
            Command = new OleDbCommand();
            da = null;
        }


        /// <summary>
        /// Returns true at the first row whose strCampo column holds non-empty text. DBNull values
        /// convert to empty text and are skipped, and strCampo must also be a column of the
        /// selected result.
        /// </summary>
        public bool ConsultaGenerica(string strSql, string strCampo, string valor,
            OleDbType tipo = OleDbType.Integer)
        {
            try
            {
                var Exist = false;
                OleDbCommand Command = new OleDbCommand();
                Conexao.Conectar();
                Command.Connection = Conexao.connection;
                // The single ? is an OLE DB positional placeholder, filled by the one parameter
                // added below.
                Command.CommandText = strSql + " WHERE " + strCampo + "=?";

                if (tipo == OleDbType.Integer)
                {
                    // Val reads the leading number of the text, so "12abc" gives 12 and
                    // non-numeric text gives 0. Math.Round uses banker's rounding, so 2.5 gives 2
                    // and 3.7 gives 4. The checked cast throws OverflowException outside int
                    // range.
                    int intValor = checked((int)Math.Round(Conversion.Val(valor)));
                    Command.Parameters.Add("?", tipo).Value = intValor;
                }
                else
                {
                    Command.Parameters.Add("?", tipo).Value = valor;
                }

                OleDbDataReader Dr = Command.ExecuteReader();
                while (Dr.Read())
                {
                    string valorCampo = Dr[strCampo].ToString();
                    if (!string.IsNullOrEmpty(valorCampo))
                    {
                        Exist = true;
                        break;
                    }
                }
                Dr.Close();
                Command.Dispose();

                return Exist;

            }
            catch (Exception ex)
            {
                throw;
            }
            finally
            {
                Conexao.Desconectar();
            }
        }


        public DataTable ConsultaGenerica(string strSql)
        {
            try
            {
                OleDbCommand aux = Command;
                Conexao.Conectar();

                aux.Connection = Conexao.connection;
                aux.CommandType = CommandType.Text;
                aux.CommandText = strSql;
                aux = null;

                da = new OleDbDataAdapter(Command);
                Dt = new DataTable();
                da.Fill(Dt);

                // The filled DataTable keeps its rows in memory, so it stays readable after
                // finally disconnects.
                return Dt;

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            finally
            {
                if (da != null)
                {
                    da.Dispose();
                    da = null;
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



        public async Task<DataTable> ConsultaGenericaAsync(string strSql)
        {
            try
            {
                OleDbCommand aux = Command;
                Conexao.Conectar();
                aux.Connection = Conexao.connection;
                aux.CommandType = CommandType.Text;
                aux.CommandText = strSql;
                aux = null;

                da = new OleDbDataAdapter(Command);
                Dt = new DataTable();
                // Fill runs on a thread-pool thread. Because it is awaited, the finally block
                // disposes the adapter and disconnects only after the table is filled.
                await Task.Run(() => da.Fill(Dt));
                return Dt;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            finally
            {
                if (da != null)
                {
                    da.Dispose();
                    da = null;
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
