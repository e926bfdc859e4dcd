using System.Configuration;
using System.Data;
using DFe.Classes.Flags;
using NFe.Classes.Informacoes.Destinatario;
using Extencoes_Solar.Solar.Extencao;

namespace Solar.Fiscal
{
    /// <summary>
    /// The state GetDestinatario reads: the caller fills the person's row (dtPessoa), the signer's
    /// company row (dt_uninfeEmpresaSelecionada, AmbienteCodigo 1 production, 2 homologation), the
    /// delivery location when one is chosen, and the screen's CPF and tax-class choices.
    /// </summary>
    public partial class GerarXMLNF
    {
        /// <summary>
        /// Postal-code service host. Read from the appSettings key HostViaCep of the program's
        /// .config when present.
        /// </summary>
        public static string HostViaCep = ConfigurationManager.AppSettings["HostViaCep"] ?? "https://viacep.com.br";

        /// <summary>Layout version, "3.10" or "4.00".</summary>
        public string _versao = "4.00";
        public ModeloDocumento _modelo = ModeloDocumento.NFe;
        /// <summary>A CPF typed on the screen; when set it is the whole recipient.</summary>
        public string _aPicCPF = "";
        /// <summary>True when a delivery location (dtLocalCliente) is chosen for the person.</summary>
        public bool _temLocal;
        /// <summary>The tax-class choice of the screen ("1 - Contribuinte"); "" keeps the person's tTributo.</summary>
        public string cbotTributo = "";
        public DataTable dtPessoa;
        public DataTable dt_uninfeEmpresaSelecionada;
        public DataTable dtLocalCliente;
        public DataTable dtEmails;
        public DataTable dtFonesx;
        public Key.Entidades.Key_Empresa DadosEmpresaLogada = new Key.Entidades.Key_Empresa();

        private Cadastro.BLL.ObterRelacaoEmailsClienteBo _ObterRelacaoEmailsCliente;
        private Cadastro.BLL.ObterRelacaoTelefonesClienteBo _ObterRelacaoFonesCliente;

        /// <summary>The postal code and the city's IBGE code of a lookup; both "" when nothing was found.</summary>
        public class retornoviacep
        {
            public string cep = "";
            public string cMuni = "";
        }

        /// <summary>The recipient's address from the person's row, as it is stored.</summary>
        protected virtual enderDest GetEnderecoDestinatario()
        {
            DataRow p = dtPessoa.Rows[0];
            return new enderDest
            {
                xLgr = p["End"].ToString().PreparaStringNFe(),
                xBairro = p["Bair"].ToString().PreparaStringNFe(),
                xMun = p["Cid"].ToString().PreparaStringNFe(),
                cMun = p["NCID"].ToString().PegaNUmerodeumaString(),
                UF = p["UF"].ToString().Trim(),
                CEP = p["Cep"].ToString().PegaNUmerodeumaString(),
                cPais = p["CPais"].ToString().Trim(),
                xPais = p["NPais"].ToString().PreparaStringNFe(),
                fone = p["Fone1"].ToString().PegaNUmerodeumaString()
            };
        }
    }
}
