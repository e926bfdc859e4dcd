/*
 * Builds the recipient block (dest) of an NF-e or NFC-e from the person row already loaded into
 * dtPessoa. When _temLocal is set, it takes the document number and state registration from
 * dtLocalCliente instead. It also looks up a CEP and IBGE code for a state and city over HTTP.
 * GetDestinatario reads shared class state (_aPicCPF, _modelo, _versao, cbotTributo, the selected
 * company table) and calls RelacionaEmailsPessoa before reading dtEmails, so that table belongs to
 * the current person. It writes back into dtPessoa's first row, filling a blank End or tTributo,
 * so later readers of that row see the adjusted values.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.IO;
using System.Net;
using System.Net.Mail;
using System.Xml.Schema;
using System.Security.Cryptography.X509Certificates;
using DFe.Classes.Flags;
using NFe.Classes;
using NFe.Classes.Informacoes;
using NFe.Classes.Informacoes.Destinatario;
using NFe.Classes.Informacoes.Emitente;
using NFe.Classes.Servicos.ConsultaCadastro;
using NFe.Classes.Servicos.Tipos;
using NFe.Utils;
using NFe.Utils.NFe;
using NFe.Utils.Email;
using System.Net.NetworkInformation;
using Microsoft.VisualBasic;
using DFe.Utils;

namespace Solar.Fiscal
{
    public partial class GerarXMLNF
    {
        /// <summary>
        /// Returns the filled dest, or null when no valid CPF or CNPJ is found. Any failure inside
        /// is rethrown as one exception asking the user to check the registration. Foreign
        /// recipients, and a CPF typed into _aPicCPF, return early with fewer fields set.
        /// </summary>
        protected virtual dest GetDestinatario(string VersaoProcesso = "4.00")
        {
            //Destinatario 

            var dest = new dest((VersaoServico)Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(_versao));

            try
            {
                // x is a second reference to the same object, so assignments through either name
                // fill the returned instance.
                var x = dest;

                if (dtPessoa != null)
                {
                    // A country code that is non-blank, numeric above zero and not 1058 marks a
                    // foreign recipient. For example "0249" gives 249, so this branch returns with
                    // only the name, an empty idEstrangeiro, the non-taxpayer flag and the
                    // address.
                    if (dtPessoa.Rows[0]["CPais"].ToString().Trim() != "1058" & dtPessoa.Rows[0]["CPais"].ToString().Trim() != "" & Conversion.Val(dtPessoa.Rows[0]["CPais"].ToString().Trim()) > 0)
                    {
                        // An AmbienteCodigo of "2" in the selected company row replaces the real
                        // name with the fixed homologation text; the same rule is repeated below
                        // for domestic recipients.
                        if (dt_uninfeEmpresaSelecionada.Rows[0]["AmbienteCodigo"].ToString() == "2")
                        {
                            x.xNome = "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";
                        }
                        else
                        {
                            x.xNome = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(dtPessoa.Rows[0]["NCLifor"].ToString(), true, false);
                        }
                        x.idEstrangeiro = "";
                        x.indIEDest = indIEDest.NaoContribuinte;
                        dest.enderDest = GetEnderecoDestinatario();
                        return dest;
                    }
                }

                var aCpf_cnpj = "";

                // A CPF already typed into _aPicCPF takes precedence over the registration and
                // returns at once, without name, address, state registration or e-mail.
                if (_aPicCPF.Trim() != "")
                {
                    aCpf_cnpj = _aPicCPF.Trim();
                    x.CPF = aCpf_cnpj;
                    dest.indIEDest = indIEDest.NaoContribuinte;
                    return dest;
                }
                else
                {
                    if(dtPessoa == null) { }
                    else
                    {
                        // With _temLocal set, the number comes from the local client's MatrCRI,
                        // falling back to the person's CPF column when that is blank.
                        if (_temLocal == false)
                        {
                            aCpf_cnpj = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(dtPessoa.Rows[0]["CPF"].ToString(), true, true);
                        }
                        else
                        {
                            aCpf_cnpj = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(dtLocalCliente.Rows[0]["MatrCRI"].ToString(), true, true);
                        }
                        if (aCpf_cnpj.Trim() == "") aCpf_cnpj = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(dtPessoa.Rows[0]["CPF"].ToString(), true, true);
                        int tamanho = aCpf_cnpj.ToString().Length;
                        // Eleven characters are treated as a CPF; an invalid one clears aCpf_cnpj,
                        // which makes the method return null below.
                        if (tamanho == 11)
                        {
                            if (!Extencoes_Solar.Solar.Extencao.ExtencaoSolar.validaCPF(aCpf_cnpj.ToString())) aCpf_cnpj = "";

                            else
                            {
                                x.CPF = aCpf_cnpj;

                            }

                        }
                        else // 14
                        {
                            // Any other length discards the value read above, re-reads it from CGC
                            // (or MatrCRI), and validates it as a CNPJ.
                            if (_temLocal == false)
                            {
                                aCpf_cnpj = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(dtPessoa.Rows[0]["CGC"].ToString(), true, true);
                            }
                            else
                            {
                                aCpf_cnpj = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(dtLocalCliente.Rows[0]["MatrCRI"].ToString(), true, true);
                            }
                            if (aCpf_cnpj.Trim() == "") aCpf_cnpj = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(dtPessoa.Rows[0]["CGC"].ToString(), true, true);
                            if (!Extencoes_Solar.Solar.Extencao.ExtencaoSolar.ValidaCNPJ(aCpf_cnpj.ToString())) aCpf_cnpj = "";
                            else
                            {
                                x.CNPJ = aCpf_cnpj;
                            }
                        }

                    }

                }

                // Only the dtPessoa branch above can fill aCpf_cnpj, so past this line dtPessoa is
                // non-null and holds a validated CPF or CNPJ.
                if (aCpf_cnpj == "") return null;

                if (dt_uninfeEmpresaSelecionada.Rows[0]["AmbienteCodigo"].ToString() == "2")
                {
                    x.xNome = "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";
                }
                else
                {
                    x.xNome = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(dtPessoa.Rows[0]["NCLifor"].ToString(), true, false);
                }



                if (dtPessoa == null) { }
                else
                {
                    // A name containing CONSUMIDOR gets no state registration. Otherwise IE comes
                    // from the person row, or from the CLI_LOCAL.IE column when _temLocal is set.
                    if (!dtPessoa.Rows[0]["NClifor"].ToString().Trim().Contains("CONSUMIDOR"))
                        if (_temLocal == false)
                        {
                            x.IE = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(dtPessoa.Rows[0]["IE"].ToString(), true, true);
                        }
                        else
                        {
                            x.IE = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(dtLocalCliente.Rows[0]["CLI_LOCAL.IE"].ToString(), true, true);
                        }


                    // For any model other than NFe, a blank address is replaced in the person row
                    // by the logged-in company's address.
                    if (_modelo != ModeloDocumento.NFe)
                        if (dtPessoa.Rows[0]["End"].ToString().Trim() == "") dtPessoa.Rows[0]["End"] = DadosEmpresaLogada.End.Trim();

                    if (dtPessoa.Rows[0]["End"].ToString().Trim() != "")
                    {
                        dest.enderDest = GetEnderecoDestinatario();
                    }
                    else
                    {
                        // A still-blank address throws only when the model is not NFCe; the catch
                        // below wraps this message.
                        if (_modelo != ModeloDocumento.NFCe)
                            throw new Exception("O Endereço é um campo OBRIGATÓRIO quando o documento é uma NFe.\r\nNão conseguimos verificar todas inconsistências de seus cadastros antes de tentar gerar um arquivo de NFe.\r\nEntão para evitar problemas indesejados, verifique seus cadastros antes de tentar efetuar uma operação desta.");
                    }
                }




                // indIEDest and the e-mail are set only when _versao is "3.10" or VersaoProcesso
                // is "4.00" (the default); any other pair returns dest as built so far.
                if (_versao != "3.10" && VersaoProcesso.Trim() != "4.00") return dest;

                if (_modelo == ModeloDocumento.NFCe)
                {
                    dest.indIEDest = indIEDest.NaoContribuinte;
                }
                else
                {

                    if (cbotTributo == null) cbotTributo = "";

                    // A blank or "0" tTributo is written back as "1" when an IE was set above and
                    // "9" otherwise. For example, IE "123456" gives "1", which maps below to
                    // ContribuinteICMS.
                    if (dtPessoa.Rows[0]["tTributo"].ToString() == "" || dtPessoa.Rows[0]["tTributo"].ToString() == "0")
                        if (((dest.IE ?? "").Trim() != ""))
                        {
                            dtPessoa.Rows[0]["tTributo"] = "1";
                        }
                        else
                        {
                            dtPessoa.Rows[0]["tTributo"] = "9";
                        }


                    // A non-blank cbotTributo overrides the stored tTributo. Either way only the
                    // first character is read, so "21" gives 2 and maps to Isento. Codes 0 and 9
                    // mean non-taxpayer; any other digit leaves indIEDest at its default.
                    if (cbotTributo.Trim() == "")
                    {
                        double tTributo = Conversion.Val(Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(dtPessoa.Rows[0]["tTributo"].ToString().Trim(), 1));
                        if (tTributo == 0)
                            dest.indIEDest = indIEDest.NaoContribuinte;
                        else if (tTributo == 1)
                            dest.indIEDest = indIEDest.ContribuinteICMS;
                        else if (tTributo == 2)
                            dest.indIEDest = indIEDest.Isento;
                        else if (tTributo == 9)
                            dest.indIEDest = indIEDest.NaoContribuinte;
                    }
                    else
                    {
                        double tTributo = Conversion.Val(Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(cbotTributo.ToString().Trim(), 1));

                        if (tTributo == 0)
                            dest.indIEDest = indIEDest.NaoContribuinte;
                        else if (tTributo == 1)
                            dest.indIEDest = indIEDest.ContribuinteICMS;
                        else if (tTributo == 2)
                            dest.indIEDest = indIEDest.Isento;
                        else if (tTributo == 9)
                            dest.indIEDest = indIEDest.NaoContribuinte;
                    }

                }

                if (dtPessoa == null) { }
                else
                {
                    // Reloads dtEmails for this person before the fallback below reads it.
                    RelacionaEmailsPessoa();

                    // The person's own Email is used when it passes ValidaEmail; otherwise the
                    // first row of the related e-mail table fills dest.email.
                    if (Extencoes_Solar.Solar.Extencao.ExtencaoSolar.ValidaEmail(dtPessoa.Rows[0]["Email"].ToString())) dest.email = dtPessoa.Rows[0]["Email"].ToString();
                    if (dest.email == null) if (dtEmails.Rows.Count > 0) dest.email = dtEmails.Rows[0]["Email"].ToString();
                }

                x = null;
            }
            catch (Exception ex)
            {
                // Only the inner message is carried into the new exception, not its type or stack
                // trace.
                throw new Exception("Problemas com o DADOS do Destinatário VERIFIQUE SEU CADASTRO.\r\n" + ex.Message);
            }
            return dest;
        }

        /// <summary>
        /// Returns a retornoviacep with a CEP and municipality code for the given state and city.
        /// Any failure (network, HTTP status, unexpected JSON) is swallowed and yields the object
        /// as newly constructed.
        /// </summary>
        public retornoviacep ObterCEPpelaCIDADE(string uf, string cidade)
        {
            retornoviacep geral = new retornoviacep();

            try
            {
                // The OR adds TLS 1.2 to the process-wide protocol set without removing protocols
                // already enabled, so it affects every later request in the process.
                System.Net.ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls12;

                // State and city are inserted into the path as given, between the host in
                // HostViaCep and the json suffix.
                string url = HostViaCep + "/ws/" + uf + "/" + cidade + "/json"; // versão json
                Uri uri = new Uri(url);

                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(uri);
                request.Method = "get";
                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                StreamReader reader = new StreamReader(response.GetResponseStream());

                var resultado = reader.ReadToEnd();

                // The body is expected to be a JSON array; each element is cast below to a
                // string-keyed dictionary.
                var model = (new System.Web.Script.Serialization.JavaScriptSerializer()).Deserialize<System.Collections.Generic.List<Object>>(resultado);

                var json_serializer = (new System.Web.Script.Serialization.JavaScriptSerializer()).Serialize(model);


                // Each entry overwrites the previous one, so with several matches the last entry's
                // cep and ibge are returned; an empty array leaves both unset.
                foreach (var v in model)
                {
                    geral.cep = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PegaNUmerodeumaString((((IDictionary<string, object>)v)["cep"].ToString()));
                    geral.cMuni = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PegaNUmerodeumaString((((IDictionary<string, object>)v)["ibge"].ToString()));
                }
            }
            catch (Exception ex)
            {}
            return geral;
        }

        /// <summary>
        /// Replaces dtEmails with the person's related e-mail rows when CClifor is numerically
        /// above zero; otherwise dtEmails keeps whatever it held before. Failures are rethrown with
        /// the person's name.
        /// </summary>
        public void RelacionaEmailsPessoa()
        {
            try
            {
                if (Conversion.Val(dtPessoa.Rows[0]["CClifor"]) > 0)
                {
                    dtEmails = new DataTable();
                    _ObterRelacaoEmailsCliente = new Cadastro.BLL.ObterRelacaoEmailsClienteBo();

                    // Math.Round rounds halves to even, so a code read as 2.5 becomes 2 before the
                    // conversion to int.
                    dtEmails = _ObterRelacaoEmailsCliente.ObterRelacaoEmailsCliente(Convert.ToInt32(Math.Round(Conversion.Val(dtPessoa.Rows[0]["CClifor"]))), "", "", "");

                }
            }
            catch (Exception ex)
            {
                throw new Exception("Encontramos problemas ao retornar os dados do(s) Email(s) do Cadastro : " + dtPessoa.Rows[0]["NClifor"].ToString());
            }
            finally
            {
                // The business object is created per call and released in finally, whether or not
                // the query succeeded.
                _ObterRelacaoEmailsCliente = null;
            }
        }
        /// <summary>
        /// Same pattern as RelacionaEmailsPessoa, for telephones: dtFonesx is replaced when CClifor
        /// is above zero and left unchanged otherwise.
        /// </summary>
        public void RelacionaTelefonesPessoa()
        {
            try
            {
                if (Conversion.Val(dtPessoa.Rows[0]["CClifor"]) > 0)
                {
                    dtFonesx = new DataTable();
                    _ObterRelacaoFonesCliente = new Cadastro.BLL.ObterRelacaoTelefonesClienteBo();

                    dtFonesx = _ObterRelacaoFonesCliente.ObterRelacaoTelefonesCliente(Convert.ToInt32(Math.Round(Conversion.Val(dtPessoa.Rows[0]["CClifor"]))), "", "", "");

                }
            }
            catch (Exception ex)
            {
                throw new Exception("Encontramos problemas ao retornar os dados do(s) Email(s) do Cadastro : " + dtPessoa.Rows[0]["NClifor"].ToString());
            }
            finally
            {
                _ObterRelacaoFonesCliente = null;
            }
        }
    }
}
