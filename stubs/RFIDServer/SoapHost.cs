// Stand-in for the RFID middleware's web services: a small HTTP listener on localhost:7500 that
// answers SOAP-RPC/encoded requests. Each service's contract (SOAP actions, element names,
// namespaces, parameter and data types) is the client proxy its callers use; a request is
// deserialized with the framework's XmlSerializer from that contract, handed to the
// implementation's method of the same name, and the result serialized back the same way.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;

namespace RFIDServer
{
	public class SoapHost
	{
		private const string SoapNs = "http://schemas.xmlsoap.org/soap/envelope/";
		private const string EncodingNs = "http://schemas.xmlsoap.org/soap/encoding/";

		private readonly HttpListener listener = new HttpListener();
		private readonly Dictionary<string, KeyValuePair<Type, object>> services = new Dictionary<string, KeyValuePair<Type, object>>(StringComparer.OrdinalIgnoreCase);

		public SoapHost(int port)
		{
			listener.Prefixes.Add("http://localhost:" + port + "/");
		}

		/// <summary>Answers requests to the path with the implementation, after the proxy type's contract.</summary>
		public void Add(string path, Type contract, object implementation)
		{
			services[path] = new KeyValuePair<Type, object>(contract, implementation);
		}

		public void Start()
		{
			listener.Start();
			new Thread(() =>
			{
				while (true)
				{
					HttpListenerContext context = listener.GetContext();
					ThreadPool.QueueUserWorkItem(state => Answer(context));
				}
			}) { IsBackground = true }.Start();
		}

		private void Answer(HttpListenerContext context)
		{
			try
			{
				string path = context.Request.Url.AbsolutePath.TrimEnd('/');
				KeyValuePair<Type, object> service;
				if (!services.TryGetValue(path, out service))
				{
					context.Response.StatusCode = 404;
					context.Response.Close();
					return;
				}
				string action = (context.Request.Headers["SOAPAction"] ?? "").Trim('"');
				Operation operation = Find(path, service, action);

				XmlReader reader = XmlReader.Create(context.Request.InputStream);
				reader.ReadToFollowing("Body", SoapNs);
				reader.ReadStartElement("Body", SoapNs);
				reader.MoveToContent();
				object[] args = (object[])operation.Request.Deserialize(reader, EncodingNs);

				object result;
				try
				{
					result = operation.Implementation.Invoke(service.Value, args);
				}
				catch (TargetInvocationException ex)
				{
					throw ex.InnerException;
				}

				Reply(context, 200, w =>
				{
					w.WriteAttributeString("soap", "encodingStyle", SoapNs, EncodingNs);
					operation.Response.Serialize(w, operation.Returns ? new object[] { result } : new object[0], new XmlSerializerNamespaces(), EncodingNs);
				});
			}
			catch (Exception ex)
			{
				Console.WriteLine("Web service: " + ex.Message);
				Reply(context, 500, w =>
				{
					w.WriteStartElement("soap", "Fault", SoapNs);
					w.WriteElementString("faultcode", "soap:Server");
					w.WriteElementString("faultstring", ex.Message);
					w.WriteEndElement();
				});
			}
		}

		/// <summary>An operation of a contract: the implementation's method of its name and its message serializers.</summary>
		private class Operation
		{
			public MethodInfo Implementation;
			public XmlSerializer Request, Response;
			public bool Returns;
		}

		private readonly Dictionary<string, Operation> operations = new Dictionary<string, Operation>();

		/// <summary>The operation of the service's contract with that SOAP action, made on its first call.</summary>
		private Operation Find(string path, KeyValuePair<Type, object> service, string action)
		{
			Type contract = service.Key;
			lock (operations)
			{
				Operation found;
				if (operations.TryGetValue(path + " " + action, out found))
					return found;
				MethodInfo method = null;
				SoapRpcMethodAttribute rpc = null;
				foreach (MethodInfo m in contract.GetMethods())
				{
					SoapRpcMethodAttribute a = (SoapRpcMethodAttribute)Attribute.GetCustomAttribute(m, typeof(SoapRpcMethodAttribute));
					if (a != null && a.Action == action)
					{
						method = m;
						rpc = a;
					}
				}
				if (method == null)
					throw new InvalidOperationException("No operation has the SOAP action " + action + ".");

				List<XmlReflectionMember> inMembers = new List<XmlReflectionMember>();
				foreach (ParameterInfo p in method.GetParameters())
					inMembers.Add(new XmlReflectionMember { MemberName = p.Name, MemberType = p.ParameterType, SoapAttributes = new SoapAttributes(p) });
				List<XmlReflectionMember> outMembers = new List<XmlReflectionMember>();
				if (method.ReturnType != typeof(void))
					outMembers.Add(new XmlReflectionMember { MemberName = "return", MemberType = method.ReturnType, SoapAttributes = new SoapAttributes(method.ReturnParameter) });
				found = new Operation();
				found.Implementation = service.Value.GetType().GetMethod(method.Name, Array.ConvertAll(method.GetParameters(), p => p.ParameterType));
				found.Request = Serializer(contract, method.Name, rpc.RequestNamespace, inMembers);
				found.Response = Serializer(contract, method.Name + "Response", rpc.ResponseNamespace, outMembers);
				found.Returns = outMembers.Count > 0;
				operations[path + " " + action] = found;
				return found;
			}
		}

		private static XmlSerializer Serializer(Type contract, string element, string ns, List<XmlReflectionMember> members)
		{
			SoapReflectionImporter importer = new SoapReflectionImporter();
			importer.IncludeTypes(contract);
			XmlMembersMapping mapping = importer.ImportMembersMapping(element, ns, members.ToArray(), true, true);
			return XmlSerializer.FromMappings(new XmlMapping[] { mapping })[0];
		}

		private static void Reply(HttpListenerContext context, int status, Action<XmlWriter> body)
		{
			MemoryStream buffer = new MemoryStream();
			using (XmlWriter w = XmlWriter.Create(buffer, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
			{
				w.WriteStartElement("soap", "Envelope", SoapNs);
				w.WriteAttributeString("xmlns", "soapenc", null, EncodingNs);
				w.WriteAttributeString("xmlns", "xsi", null, "http://www.w3.org/2001/XMLSchema-instance");
				w.WriteAttributeString("xmlns", "xsd", null, "http://www.w3.org/2001/XMLSchema");
				w.WriteStartElement("soap", "Body", SoapNs);
				body(w);
				w.WriteEndElement();
				w.WriteEndElement();
			}
			context.Response.StatusCode = status;
			context.Response.ContentType = "text/xml; charset=utf-8";
			context.Response.ContentLength64 = buffer.Length;
			context.Response.OutputStream.Write(buffer.ToArray(), 0, (int)buffer.Length);
			context.Response.Close();
		}
	}
}
