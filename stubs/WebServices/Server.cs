// Stand-in for the vendor's web services: an HttpListener that takes SOAP 1.1 document/literal
// calls as the proxies in SytaZo.SystemFramework send them and answers them through Services.
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;

namespace WebServices
{
	public sealed class Server : IDisposable
	{
		public const string Prefix = "http://localhost:57074/";
		private const string Soap = "http://schemas.xmlsoap.org/soap/envelope/";
		private const string Tempuri = "http://tempuri.org/";

		private readonly HttpListener _listener = new HttpListener();
		private readonly Services _services;

		public Server(string folder)
		{
			_services = new Services(folder);
			_listener.Prefixes.Add(Prefix);
		}

		public void Start()
		{
			_listener.Start();
			new Thread(Listen) { IsBackground = true }.Start();
		}

		public void Dispose()
		{
			_listener.Close();
		}

		private void Listen()
		{
			while (true)
			{
				HttpListenerContext context;
				try
				{
					context = _listener.GetContext();
				}
				catch (Exception)
				{
					return;
				}
				Answer(context);
			}
		}

		/// <summary>
		/// The service is the last part of the path ("/WebServices/user.asmx" is User.asmx), the
		/// member the element in the SOAP body. A failing member is answered with a SOAP fault.
		/// </summary>
		private void Answer(HttpListenerContext context)
		{
			string method = null;
			object result = null;
			Exception error = null;
			try
			{
				XElement call = XDocument.Load(context.Request.InputStream).Root.Element(XName.Get("Body", Soap)).Elements().First();
				method = call.Name.LocalName;
				string service = Path.GetFileNameWithoutExtension(context.Request.Url.AbsolutePath).ToLowerInvariant();
				result = _services.Call(service, method, name => (string)call.Element(XName.Get(name, Tempuri)));
			}
			catch (Exception e)
			{
				error = e;
				Console.Error.WriteLine(e);
			}

			var output = new MemoryStream();
			using (XmlWriter writer = XmlWriter.Create(output, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
			{
				writer.WriteStartElement("soap", "Envelope", Soap);
				writer.WriteStartElement("soap", "Body", Soap);
				if (error != null)
				{
					writer.WriteStartElement("soap", "Fault", Soap);
					writer.WriteElementString("faultcode", "soap:Server");
					writer.WriteElementString("faultstring", error.Message);
					writer.WriteElementString("detail", "");
					writer.WriteEndElement();
					context.Response.StatusCode = 500;
				}
				else
				{
					writer.WriteStartElement(method + "Response", Tempuri);
					if (result != null)
					{
						writer.WriteStartElement(method + "Result", Tempuri);
						if (result is byte[] bytes)
							writer.WriteBase64(bytes, 0, bytes.Length);
						else if (result is DataSet data)
						{
							// A server sends the rows it has read as unchanged rows.
							data.AcceptChanges();
							((IXmlSerializable)data).WriteXml(writer);
						}
						else
							writer.WriteString(Convert.ToString(result, CultureInfo.InvariantCulture));
						writer.WriteEndElement();
					}
					writer.WriteEndElement();
				}
				writer.WriteEndElement();
				writer.WriteEndElement();
			}
			byte[] body = output.ToArray();
			context.Response.ContentType = "text/xml; charset=utf-8";
			context.Response.ContentLength64 = body.Length;
			context.Response.OutputStream.Write(body, 0, body.Length);
			context.Response.Close();
		}
	}
}
