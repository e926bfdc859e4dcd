using System;
using System.Data.OleDb;
using Loguin.DAL;

namespace GENERIC.DAL
{
    /// <summary>
    /// Tells whether a table has a column, from the columns that a query of the table gives back.
    /// </summary>
    public class VerificoSeoCampoExisteDao
    {
        public bool CampoExiste(string campo, string tabela)
        {
            try
            {
                Conexao.Conectar();
                OleDbCommand Command = new OleDbCommand();
                Command.Connection = Conexao.connection;
                Command.CommandText = "SELECT * FROM " + tabela + " WHERE 1=0";

                OleDbDataReader Dr = Command.ExecuteReader();
                bool Existe = false;
                for (int i = 0; i < Dr.FieldCount; i++)
                {
                    if (string.Equals(Dr.GetName(i), campo, StringComparison.OrdinalIgnoreCase))
                        Existe = true;
                }
                Dr.Close();
                return Existe;
            }
            finally
            {
                Conexao.Desconectar();
            }
        }
    }
}
