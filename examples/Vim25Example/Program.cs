/*
 * Builds a QueryServiceList request for the service manager reference and turns it into a SOAP 1.1
 * message through an XmlSerializer-based TypedMessageConverter, then prints its indented XML. It
 * then parses a fixed SOAP 1.1 response into a message and converts it back into a
 * QueryServiceListResponse with a second converter from the same helper. Finally it prints each
 * returned service.
 */
using System;
using System.IO;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.Xml;
using Vim25Api;

namespace Vim25Example
{
    /// <summary>
    /// Writes a QueryServiceList request as a SOAP message, prints it, and reads a response message back.
    /// </summary>
    internal static class Program
    {
        /// <summary>
        /// Both directions use the same action string. XmlSerializerFormatAttribute makes the
        /// converter serialize the message types with XmlSerializer instead of the data contract
        /// serializer.
        /// </summary>
        private static TypedMessageConverter Converter(Type type)
        {
            return TypedMessageConverter.Create(type, "urn:vim25/QueryServiceList", new XmlSerializerFormatAttribute());
        }

        private static void Main()
        {
            var serviceManager = new ManagedObjectReference { type = "ServiceManager", Value = "ServiceMgr" };
            var request = new QueryServiceListRequest(serviceManager, "diagnostics", new[] { "host-1" });
            var message = Converter(typeof(QueryServiceListRequest)).ToMessage(request, MessageVersion.Soap11);
            var text = new StringWriter();
            // The using block disposes the writer, which flushes everything into text before it is
            // printed; printing inside the block could show a truncated envelope.
            using (var writer = XmlWriter.Create(text, new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true }))
                message.WriteMessage(writer);
            Console.WriteLine("-- request");
            Console.WriteLine(text);

            const string xml =
                "<s:Envelope xmlns:s='http://schemas.xmlsoap.org/soap/envelope/'><s:Body>" +
                "<QueryServiceListResponse xmlns='urn:vim25'><returnval><serviceName>diagnostics</serviceName>" +
                "<service type='ServiceManagerService'>svc-1</service><location>host-1</location></returnval>" +
                "</QueryServiceListResponse></s:Body></s:Envelope>";
            var reply = Message.CreateMessage(XmlReader.Create(new StringReader(xml)), int.MaxValue, MessageVersion.Soap11);
            var response = (QueryServiceListResponse)Converter(typeof(QueryServiceListResponse)).FromMessage(reply);
            Console.WriteLine("-- response");
            foreach (var info in response.returnval)
                Console.WriteLine("{0}: {1} {2} at {3}", info.serviceName, info.service.type, info.service.Value, string.Join(", ", info.location));
        }
    }
}
