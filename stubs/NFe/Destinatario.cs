// Stands in for the NF-e library (not served here): the recipient block (dest) of an invoice.
using DFe.Classes.Flags;

namespace NFe.Classes.Informacoes.Destinatario
{
    /// <summary>The recipient's place in the state tax register, as the callers map it from tTributo 1, 2 and 9.</summary>
    public enum indIEDest
    {
        ContribuinteICMS = 1,
        Isento = 2,
        NaoContribuinte = 9
    }

    /// <summary>
    /// The recipient of the invoice. It carries a CPF or a CNPJ, never both: setting one to a value
    /// clears the other.
    /// </summary>
    public class dest
    {
        private string _cpf;
        private string _cnpj;

        public dest(VersaoServico versao) { }

        public string CPF
        {
            get { return _cpf; }
            set { _cpf = value; if (value != null) _cnpj = null; }
        }

        public string CNPJ
        {
            get { return _cnpj; }
            set { _cnpj = value; if (value != null) _cpf = null; }
        }

        public string idEstrangeiro { get; set; }
        public string xNome { get; set; }
        public enderDest enderDest { get; set; }
        public indIEDest indIEDest { get; set; }
        public string IE { get; set; }
        public string email { get; set; }
    }

    /// <summary>The recipient's address.</summary>
    public class enderDest
    {
        public string xLgr { get; set; }
        public string xBairro { get; set; }
        public string cMun { get; set; }
        public string xMun { get; set; }
        public string UF { get; set; }
        public string CEP { get; set; }
        public string cPais { get; set; }
        public string xPais { get; set; }
        public string fone { get; set; }
    }
}
