// Stand-in for the SAP system's SOAP web service Z_SCAN_TX (SOAP 1.1, document/literal, namespace
// urn:sap-com:document:sap:soap:functions:mc-style). It serves ZzScanWrite on 127.0.0.1 (port 8002,
// or the first argument), appends every call to its journal (SAP_WS_JOURNAL, else
// ~/.scangw/sap-ws-journal.txt) and answers Retcode and Rettext computed from the call.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

const string Sap = "urn:sap-com:document:sap:soap:functions:mc-style";
const string Soap = "http://schemas.xmlsoap.org/soap/envelope/";
var port = args.Length > 0 ? args[0] : "8002";
var journal = Environment.GetEnvironmentVariable("SAP_WS_JOURNAL") is string j && j != ""
    ? j : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".scangw", "sap-ws-journal.txt");
Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(journal)));

var listener = new HttpListener();
listener.Prefixes.Add($"http://127.0.0.1:{port}/");
listener.Start();
Console.WriteLine($"SAP web service stand-in on http://127.0.0.1:{port}/, journal {journal}");
while (true)
{
    var context = listener.GetContext();
    string reply;
    try
    {
        // The call element is searched for anywhere in the posted XML, so the stub does not check
        // the SOAP Envelope or Body around it, although SOAP 1.1 places the call as a child of
        // Body. No ZzScanWrite element, or more than one, makes Single throw, and the catch turns
        // that into a 500 fault.
        var call = XDocument.Load(context.Request.InputStream).Descendants(XName.Get("ZzScanWrite", Sap)).Single();
        string Field(string name) => call.Elements().FirstOrDefault(e => e.Name.LocalName == name)?.Value ?? "";
        var (anwendung, scaninput, scanformat, servicename, scannername) =
            (Field("Anwendung"), Field("Scaninput"), Field("Scanformat"), Field("Servicename"), Field("Scannername"));
        File.AppendAllText(journal, $"{DateTime.Now:s}\tZzScanWrite\tAnwendung={anwendung}\tScaninput={scaninput}\tScanformat={scanformat}\tServicename={servicename}\tScannername={scannername}{Environment.NewLine}");
        var (retcode, rettext) = scaninput == ""
            ? (4, "No scan input")
            : (0, $"{anwendung}: {scaninput} from {scannername} ({servicename}) stored");
        reply = new XDocument(new XElement(XName.Get("Envelope", Soap), new XAttribute(XNamespace.Xmlns + "soap-env", Soap),
            new XElement(XName.Get("Body", Soap),
                new XElement(XName.Get("ZzScanWriteResponse", Sap), new XAttribute(XNamespace.Xmlns + "n0", Sap),
                    new XElement("Retcode", retcode), new XElement("Rettext", rettext))))).ToString();
    }
    catch (Exception ex)
    {
        context.Response.StatusCode = 500;
        reply = new XDocument(new XElement(XName.Get("Envelope", Soap), new XElement(XName.Get("Body", Soap),
            new XElement(XName.Get("Fault", Soap), new XElement("faultcode", "soap-env:Client"), new XElement("faultstring", ex.Message))))).ToString();
    }
    var bytes = Encoding.UTF8.GetBytes(reply);
    context.Response.ContentType = "text/xml; charset=utf-8";
    context.Response.OutputStream.Write(bytes, 0, bytes.Length);
    context.Response.Close();
}
