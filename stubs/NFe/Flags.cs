// Stands in for the NF-e library (not served here): the flags the callers use.
namespace DFe.Classes.Flags
{
    /// <summary>Layout version of the service; callers cast it from the version text's whole part ("3.10" gives 3).</summary>
    public enum VersaoServico
    {
        Versao310 = 3,
        Versao400 = 4
    }

    /// <summary>Fiscal document model (55 for NF-e, 65 for NFC-e).</summary>
    public enum ModeloDocumento
    {
        NFe = 55,
        NFCe = 65
    }
}
