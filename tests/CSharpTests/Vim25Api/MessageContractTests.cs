/*
 * Checks the vim25 message contracts by writing a QueryServiceListRequest through WCF's
 * TypedMessageConverter with XmlSerializer formatting, then reading a handwritten SOAP 1.1 reply
 * back into a QueryServiceListResponse. The request half inspects the body's element names, order
 * and attributes. The response half checks that nested reply elements land in the returnval
 * fields.
 */
using System.IO;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.Xml;
using System.Xml.Linq;
using Vim25Api;
using Xunit;

namespace EvteTo.Tests.Vim25Api
{
    public class MessageContractTests
    {
        static readonly XNamespace Vim = "urn:vim25";

        /// <summary>
        /// XmlSerializerFormatAttribute makes the converter follow XmlSerializer mapping rules. The
        /// same action string is used for the request and the response.
        /// </summary>
        static TypedMessageConverter Converter<T>(string action) =>
            TypedMessageConverter.Create(typeof(T), action, new XmlSerializerFormatAttribute());

        [Fact]
        public void RequestIsWrittenAsItsSoapBodyAndResponseIsReadBack()
        {
            var mor = new ManagedObjectReference { type = "ServiceManager", Value = "ServiceMgr" };
            var request = new QueryServiceListRequest(mor, "diagnostics", new[] { "host-1", "host-2" });
            // Soap11 matches the envelope namespace used in the reply below.
            var message = Converter<QueryServiceListRequest>("urn:vim25/QueryServiceList").ToMessage(request, MessageVersion.Soap11);
            var body = XElement.Load(message.GetReaderAtBodyContents());

            Assert.Equal(Vim + "QueryServiceList", body.Name);
            var fields = body.Elements();
            // The location array is written as repeated sibling elements without a wrapper, after
            // _this and serviceName.
            Assert.Equal(new[] { "_this", "serviceName", "location", "location" }, System.Linq.Enumerable.Select(fields, e => e.Name.LocalName));
            var @this = body.Element(Vim + "_this");
            // The reference's type becomes an XML attribute and its Value the element text.
            Assert.Equal("ServiceManager", (string)@this.Attribute("type"));
            Assert.Equal("ServiceMgr", @this.Value);
            Assert.Equal("diagnostics", (string)body.Element(Vim + "serviceName"));

            const string xml =
                "<s:Envelope xmlns:s='http://schemas.xmlsoap.org/soap/envelope/'><s:Body>" +
                "<QueryServiceListResponse xmlns='urn:vim25'><returnval><serviceName>diagnostics</serviceName>" +
                "<service type='ServiceManagerService'>svc-1</service><location>host-1</location></returnval>" +
                "</QueryServiceListResponse></s:Body></s:Envelope>";
            // The second argument is the header size limit, set as high as it goes.
            var reply = Message.CreateMessage(XmlReader.Create(new StringReader(xml)), int.MaxValue, MessageVersion.Soap11);
            var response = (QueryServiceListResponse)Converter<QueryServiceListResponse>("urn:vim25/QueryServiceList").FromMessage(reply);

            var info = Assert.Single(response.returnval);
            Assert.Equal("diagnostics", info.serviceName);
            Assert.Equal("ServiceManagerService", info.service.type);
            Assert.Equal("svc-1", info.service.Value);
            // A single location element becomes a one-item array.
            Assert.Equal(new[] { "host-1" }, info.location);
        }
    }
}
