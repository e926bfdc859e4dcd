// Stands in for the NF-e library (not served here): the certificate helper, and the namespaces
// that the callers' using lines name but whose members they do not call.
using System.Security.Cryptography.X509Certificates;

namespace DFe.Utils
{
    public static class CertificadoDigitalUtils
    {
        /// <summary>
        /// Lists the current user's personal certificate store and returns its first certificate,
        /// or null when none is installed.
        /// </summary>
        public static X509Certificate2 ListareObterDoRepositorio()
        {
            var store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            store.Open(OpenFlags.ReadOnly);
            try
            {
                return store.Certificates.Count > 0 ? store.Certificates[0] : null;
            }
            finally
            {
                store.Close();
            }
        }
    }
}

// A namespace reaches a caller only through a type in it.
namespace NFe.Classes { internal static class Namespace { } }
namespace NFe.Classes.Informacoes { internal static class Namespace { } }
namespace NFe.Classes.Informacoes.Emitente { internal static class Namespace { } }
namespace NFe.Classes.Servicos.ConsultaCadastro { internal static class Namespace { } }
namespace NFe.Classes.Servicos.Tipos { internal static class Namespace { } }
namespace NFe.Utils { internal static class Namespace { } }
namespace NFe.Utils.NFe { internal static class Namespace { } }
namespace NFe.Utils.Email { internal static class Namespace { } }
