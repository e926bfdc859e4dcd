// Stands in for the ViaCEP postal-code web service. Answers GET /ws/<UF>/<city>/json with the
// entries of ceps.json (next to the program) for that state and city, [] when none match.
// Usage: mono ViaCep.exe <port>   listens on 127.0.0.1, writes "ready", serves until stopped.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web.Script.Serialization;

static class Program
{
    static void Main(string[] args)
    {
        var json = new JavaScriptSerializer();
        var ceps = json.Deserialize<List<Dictionary<string, object>>>(
            File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ceps.json")));
        var listener = new HttpListener();
        listener.Prefixes.Add("http://127.0.0.1:" + args[0] + "/");
        listener.Start();
        Console.WriteLine("ready");
        while (true)
        {
            var ctx = listener.GetContext();
            var parts = Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath).Trim('/').Split('/');
            var body = "[]";
            if (parts.Length == 4 && parts[0] == "ws" && parts[3] == "json")
                body = json.Serialize(ceps.Where(c => Igual(c["uf"], parts[1]) && Igual(c["localidade"], parts[2])));
            else
                ctx.Response.StatusCode = 400;
            var bytes = Encoding.UTF8.GetBytes(body);
            ctx.Response.ContentType = "application/json; charset=utf-8";
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
            ctx.Response.Close();
        }
    }

    // State and city match without regard to case or accents.
    static bool Igual(object a, string b)
    {
        return string.Compare(a.ToString(), b, CultureInfo.InvariantCulture,
            CompareOptions.IgnoreCase | CompareOptions.IgnoreNonSpace) == 0;
    }
}
