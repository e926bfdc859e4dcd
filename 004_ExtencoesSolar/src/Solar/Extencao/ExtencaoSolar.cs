using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;

namespace Extencoes_Solar.Solar.Extencao
{
    /// <summary>
    /// String, date, document and file helpers shared by the parts. Marked as a standard module so
    /// Visual Basic callers reach the members unqualified once the namespace or the module is
    /// imported; the string helpers are also extension methods (s.Left(20), s.isNumero).
    /// </summary>
    [Microsoft.VisualBasic.CompilerServices.StandardModule]
    public static class ExtencaoSolar
    {
        private static readonly Random aleatorio = new Random();

        /// <summary>
        /// Host tried by the connection checks when the caller passes "". Read from the
        /// appSettings key HostVerificacaoInternet of the program's .config when present.
        /// </summary>
        public static string HostVerificacaoInternet =
            ConfigurationManager.AppSettings["HostVerificacaoInternet"] ?? "www.google.com";

        /// <summary>The first tamanho characters, as Strings.Left: Nothing gives "".</summary>
        public static string Left(this string texto, int tamanho)
        {
            texto = texto ?? "";
            return tamanho >= texto.Length ? texto : texto.Substring(0, tamanho);
        }

        /// <summary>The last tamanho characters, as Strings.Right: Nothing gives "".</summary>
        public static string Right(this string texto, int tamanho)
        {
            texto = texto ?? "";
            return tamanho >= texto.Length ? texto : texto.Substring(texto.Length - tamanho);
        }

        /// <summary>
        /// Cleans text for an NF-e field: trims it and collapses repeated spaces. With
        /// removerAcentos, accents are dropped (Ç gives C, º gives o) and so is every character
        /// outside printable ASCII and the XML-reserved &lt; &gt; &amp; " '. With
        /// somenteLetrasENumeros, only letters and digits stay, so "12.345-678" gives "12345678"
        /// and a short date "01/02/2024" gives "01022024".
        /// </summary>
        public static string PreparaStringNFe(this string texto, bool removerAcentos = true, bool somenteLetrasENumeros = false)
        {
            texto = texto ?? "";
            if (removerAcentos)
            {
                var sb = new StringBuilder();
                foreach (char c in texto.Replace('º', 'o').Replace('°', 'o').Replace('ª', 'a').Normalize(NormalizationForm.FormD))
                {
                    if (c >= ' ' && c <= '~' && "<>&\"'".IndexOf(c) < 0) sb.Append(c);
                }
                texto = sb.ToString();
            }
            if (somenteLetrasENumeros) texto = new string(texto.Where(char.IsLetterOrDigit).ToArray());
            return Regex.Replace(texto, @"\s+", " ").Trim();
        }

        /// <summary>
        /// The number the text holds in the current culture, or 0 when it holds none (an empty
        /// Sum read through ToString, for example).
        /// </summary>
        public static double isNumero(this string texto)
        {
            double valor;
            return double.TryParse(texto, NumberStyles.Any, CultureInfo.CurrentCulture, out valor) ? valor : 0;
        }

        public static DateTime PrimeiroDiaMes(DateTime data)
        {
            return new DateTime(data.Year, data.Month, 1);
        }

        public static DateTime UltimoDiaMes(DateTime data)
        {
            return PrimeiroDiaMes(data).AddMonths(1).AddDays(-1);
        }

        public static DateTime PrimeiroDiaAno(DateTime data)
        {
            return new DateTime(data.Year, 1, 1);
        }

        public static DateTime UltimoDiaAno(DateTime data)
        {
            return new DateTime(data.Year, 12, 31);
        }

        /// <summary>
        /// Sets chave=valor under [secao] in the .ini file, creating the file, the section or the
        /// key as needed. Section and key names match case-insensitively, and an existing key keeps
        /// its line and name while its value is replaced.
        /// </summary>
        public static void WriteINI(string secao, string chave, string valor, string arquivo)
        {
            var linhas = File.Exists(arquivo) ? File.ReadAllLines(arquivo).ToList() : new List<string>();
            string novaLinha = chave + "=" + valor;
            int inicio = linhas.FindIndex(l => l.Trim().Equals("[" + secao + "]", StringComparison.OrdinalIgnoreCase));
            if (inicio < 0)
            {
                linhas.Add("[" + secao + "]");
                linhas.Add(novaLinha);
            }
            else
            {
                int fim = inicio + 1;
                while (fim < linhas.Count && !linhas[fim].TrimStart().StartsWith("[")) fim++;
                int atual = linhas.FindIndex(inicio + 1, fim - inicio - 1, l =>
                    l.IndexOf('=') > 0 && l.Substring(0, l.IndexOf('=')).Trim().Equals(chave, StringComparison.OrdinalIgnoreCase));
                if (atual >= 0)
                {
                    linhas[atual] = linhas[atual].Substring(0, linhas[atual].IndexOf('=') + 1) + valor;
                }
                else
                {
                    while (fim > inicio + 1 && linhas[fim - 1].Trim() == "") fim--;
                    linhas.Insert(fim, novaLinha);
                }
            }
            File.WriteAllLines(arquivo, linhas);
        }

        /// <summary>
        /// Encrypts texto with AES under a key and IV derived from senha (PBKDF2), giving Base64.
        /// The same text and passphrase always give the same value.
        /// </summary>
        public static string EncryptINI(string texto, string senha)
        {
            using (var derivacao = new Rfc2898DeriveBytes(senha ?? "", Encoding.UTF8.GetBytes("ExtencaoSolar.INI"), 1000))
            using (var aes = Aes.Create())
            {
                aes.Key = derivacao.GetBytes(32);
                aes.IV = derivacao.GetBytes(16);
                byte[] dados = Encoding.UTF8.GetBytes(texto ?? "");
                using (var cifrador = aes.CreateEncryptor())
                {
                    return Convert.ToBase64String(cifrador.TransformFinalBlock(dados, 0, dados.Length));
                }
            }
        }

        /// <summary>
        /// True for a CNPJ whose two check digits are right. Punctuation is ignored; anything
        /// other than 14 digits, or 14 equal digits, is invalid.
        /// </summary>
        public static bool ValidaCNPJ(string cnpj)
        {
            return DigitosConferem(PegaNUmerodeumaString(cnpj), 14, new[] { 6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2 });
        }

        /// <summary>
        /// True for a CPF whose two check digits are right. Punctuation is ignored; anything
        /// other than 11 digits, or 11 equal digits, is invalid.
        /// </summary>
        public static bool validaCPF(string cpf)
        {
            return DigitosConferem(PegaNUmerodeumaString(cpf), 11, new[] { 11, 10, 9, 8, 7, 6, 5, 4, 3, 2 });
        }

        /// <summary>
        /// Modulo-11 check of the last two digits. pesos holds the weights for the second check
        /// digit; the first one uses the same list without its first weight.
        /// </summary>
        private static bool DigitosConferem(string numero, int tamanho, int[] pesos)
        {
            if (numero.Length != tamanho || numero.All(c => c == numero[0])) return false;
            for (int digito = 0; digito < 2; digito++)
            {
                int quantos = tamanho - 2 + digito;
                int soma = 0;
                for (int i = 0; i < quantos; i++) soma += (numero[i] - '0') * pesos[pesos.Length - quantos + i];
                int resto = soma % 11;
                if (numero[quantos] - '0' != (resto < 2 ? 0 : 11 - resto)) return false;
            }
            return true;
        }

        /// <summary>True for a plain address such as nome.sobrenome@dominio.com.br.</summary>
        public static bool ValidaEmail(string email)
        {
            return Regex.IsMatch((email ?? "").Trim(), @"^[A-Za-z0-9_%+-]+(\.[A-Za-z0-9_%+-]+)*@[A-Za-z0-9-]+(\.[A-Za-z0-9-]+)*\.[A-Za-z]{2,}$");
        }

        /// <summary>
        /// True when the trimmed text is one address that the framework's mail parser accepts,
        /// with no display name, and whose domain has a dot.
        /// </summary>
        public static bool ValidaEmail2(string email)
        {
            email = (email ?? "").Trim();
            try
            {
                var endereco = new System.Net.Mail.MailAddress(email);
                return endereco.Address == email && endereco.Host.Contains(".");
            }
            catch (FormatException)
            {
                return false;
            }
            catch (ArgumentException)
            {
                return false;
            }
        }

        /// <summary>Only the digits of the text, in order: "12.345-678" gives "12345678".</summary>
        public static string PegaNUmerodeumaString(this string texto)
        {
            return new string((texto ?? "").Where(char.IsDigit).ToArray());
        }

        /// <summary>
        /// The folder part of a file path, with its trailing separator: C:\SOLAR\DADOS\EMP.MDB
        /// gives C:\SOLAR\DADOS\. Both \ and / separate, so Windows paths split the same here.
        /// </summary>
        public static string PegarPastadeumArquivo_PATH(string arquivo)
        {
            arquivo = arquivo ?? "";
            return arquivo.Substring(0, arquivo.LastIndexOfAny(new[] { '\\', '/' }) + 1);
        }

        /// <summary>
        /// The names (without folder) of the files in pasta whose name ends with extensao,
        /// compared case-insensitively. Where \ is no separator (Mono on Linux), a file written
        /// as pasta + name is one literal name beside the folder, and it is listed too.
        /// </summary>
        public static List<string> PegarArquivosdeum_Caminho(string extensao, string pasta)
        {
            var nomes = Directory.GetFiles(pasta).Select(Path.GetFileName).ToList();
            if (Path.DirectorySeparatorChar != '\\' && pasta.Contains('\\'))
            {
                string prefixo = pasta.EndsWith("\\") ? pasta : pasta + "\\";
                string dono = Path.GetDirectoryName(prefixo), inicio = Path.GetFileName(prefixo);
                nomes.AddRange(Directory.GetFiles(dono == "" ? "." : dono).Select(Path.GetFileName)
                    .Where(nome => nome.StartsWith(inicio, StringComparison.Ordinal) && nome.IndexOf('\\', inicio.Length) < 0)
                    .Select(nome => nome.Substring(inicio.Length)));
            }
            return nomes.Where(nome => nome.EndsWith(extensao, StringComparison.OrdinalIgnoreCase)).ToList();
        }

        /// <summary>The whole text of an XML file, as it is on disk.</summary>
        public static string ObterStringdeXML(string arquivo)
        {
            return File.ReadAllText(arquivo);
        }

        /// <summary>
        /// True when a TCP connection to endereco (HostVerificacaoInternet when "") on porta
        /// (default 80) opens within tempoLimite milliseconds (default 3000). Never throws.
        /// </summary>
        public static bool Verificar_conexion_a_internet(string endereco, int? porta, int? tempoLimite)
        {
            try
            {
                using (var cliente = new TcpClient())
                {
                    var conexao = cliente.ConnectAsync(HostOuPadrao(endereco), porta ?? 80);
                    return conexao.Wait(tempoLimite ?? 3000) && cliente.Connected;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// True when endereco (HostVerificacaoInternet when "") answers a ping within tempoLimite
        /// milliseconds (default 3000), sending dados (32 bytes when Nothing). Never throws.
        /// </summary>
        public static bool Verificar_conexion_a_internet_Ping(string endereco, int? tempoLimite, byte[] dados)
        {
            try
            {
                using (var ping = new Ping())
                {
                    return ping.Send(HostOuPadrao(endereco), tempoLimite ?? 3000, dados ?? new byte[32]).Status == IPStatus.Success;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        private static string HostOuPadrao(string endereco)
        {
            return string.IsNullOrWhiteSpace(endereco) ? HostVerificacaoInternet : endereco.Trim();
        }

        /// <summary>Spaces become underscores: "LOJA DO ZE" gives "LOJA_DO_ZE".</summary>
        public static string UnderlinenoeEspacos(this string texto)
        {
            return (texto ?? "").Replace(' ', '_');
        }

        /// <summary>Left-pads with zeros to tamanho characters; longer text is kept whole.</summary>
        public static string ZeroFill(this string texto, int tamanho)
        {
            return (texto ?? "").PadLeft(tamanho, '0');
        }

        /// <summary>
        /// tamanho random characters: digits only, or digits and capital letters when comLetras.
        /// </summary>
        public static string embaralha_numeros(int tamanho, bool comLetras)
        {
            const string simbolos = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ";
            var sb = new StringBuilder();
            lock (aleatorio)
            {
                for (int i = 0; i < tamanho; i++) sb.Append(simbolos[aleatorio.Next(comLetras ? simbolos.Length : 10)]);
            }
            return sb.ToString();
        }

        /// <summary>The characters of semente in a random order, so the code keeps its length.</summary>
        public static string Gerar_Codigo_Randonico(string semente)
        {
            lock (aleatorio)
            {
                return new string((semente ?? "").OrderBy(c => aleatorio.Next()).ToArray());
            }
        }

        /// <summary>One-way form of a password: the SHA-256 of its UTF-8 text in capital hex.</summary>
        public static string CriptSenha(string senha)
        {
            using (var sha = SHA256.Create())
            {
                return string.Concat(sha.ComputeHash(Encoding.UTF8.GetBytes(senha ?? "")).Select(b => b.ToString("X2")));
            }
        }

        /// <summary>Removes special characters: only letters, digits and spaces stay.</summary>
        public static string RemoveCe(this string texto)
        {
            return new string((texto ?? "").Where(c => char.IsLetterOrDigit(c) || c == ' ').ToArray());
        }

        private static readonly Dictionary<string, int> codigosUF = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase)
        {
            { "RO", 11 }, { "AC", 12 }, { "AM", 13 }, { "RR", 14 }, { "PA", 15 }, { "AP", 16 }, { "TO", 17 },
            { "MA", 21 }, { "PI", 22 }, { "CE", 23 }, { "RN", 24 }, { "PB", 25 }, { "PE", 26 }, { "AL", 27 },
            { "SE", 28 }, { "BA", 29 }, { "MG", 31 }, { "ES", 32 }, { "RJ", 33 }, { "SP", 35 }, { "PR", 41 },
            { "SC", 42 }, { "RS", 43 }, { "MS", 50 }, { "MT", 51 }, { "GO", 52 }, { "DF", 53 }
        };

        /// <summary>The IBGE code of a state given by its UF (MT gives 51), or 0 for an unknown UF.</summary>
        public static int meuCUF(string uf)
        {
            int codigo;
            return codigosUF.TryGetValue((uf ?? "").Trim(), out codigo) ? codigo : 0;
        }

        /// <summary>
        /// Turns a number written in the current culture into SQL form: group separators go and
        /// the decimal separator becomes a dot, so "1.234,56" under pt-BR gives "1234.56".
        /// </summary>
        public static string ReverteDecimel(string valor)
        {
            var formato = CultureInfo.CurrentCulture.NumberFormat;
            return (valor ?? "").Trim().Replace(formato.NumberGroupSeparator, "").Replace(formato.NumberDecimalSeparator, ".");
        }

        /// <summary>
        /// The part of texto from the first separador to the end, separador included: "12345-6"
        /// with "-" gives "-6". Without separador the whole text is returned.
        /// </summary>
        public static string PegarParteDeUmaString(this string texto, string separador)
        {
            texto = texto ?? "";
            int posicao = texto.IndexOf(separador, StringComparison.Ordinal);
            return posicao < 0 ? texto : texto.Substring(posicao);
        }

        /// <summary>As PegarParteDeUmaString, but gives "" (nada) when separador is missing.</summary>
        public static string PegarParteDeUmaStringNADA(this string texto, string separador)
        {
            return (texto ?? "").Contains(separador) ? PegarParteDeUmaString(texto, separador) : "";
        }
    }
}
