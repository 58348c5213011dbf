// Stand-in for Nancy 1.x Negotiator (Nancy.Responses.Negotiation) and its With... calls.
namespace Nancy.Responses.Negotiation
{
    /// <summary>
    /// Nancy chooses the format by Accept; here the host always writes JSON.
    /// </summary>
    public class Negotiator
    {
        public HttpStatusCode StatusCode { get; private set; } = HttpStatusCode.OK;
        public string ContentType { get; private set; } = "application/json";
        public object Model { get; private set; }

        public Negotiator WithStatusCode(HttpStatusCode statusCode)
        {
            StatusCode = statusCode;
            return this;
        }

        public Negotiator WithContentType(string contentType)
        {
            ContentType = contentType;
            return this;
        }

        public Negotiator WithModel(object model)
        {
            Model = model;
            return this;
        }
    }
}
