// Stand-in for Nancy 1.x: NancyModule with its route indexers (Get["path"] = ..., Post["path"] = ...),
// Negotiate, Request, and the route table that the self-host (NancyHost) matches requests against.
using System;
using System.Collections.Generic;
using System.IO;
using Nancy.Responses.Negotiation;

namespace Nancy
{
    public enum HttpStatusCode
    {
        OK = 200,
        BadRequest = 400,
        NotFound = 404,
        InternalServerError = 500
    }

    /// <summary>The request that a route is handling.</summary>
    public class Request
    {
        public Stream Body { get; set; }
    }

    /// <summary>One route: method, path pattern ("api/x/{id:int}") and its action.</summary>
    public class Route
    {
        public string Method { get; }
        public string Path { get; }
        public Func<dynamic, dynamic> Action { get; }

        public Route(string method, string path, Func<dynamic, dynamic> action)
        {
            Method = method;
            Path = path;
            Action = action;
        }

        private static string[] Segments(string path)
        {
            return path.Trim('/').Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
        }

        /// <summary>Matches a request path; gives the captured parameters, or null when it doesn't match.
        /// "{name}" captures any segment, "{name:int}" only whole numbers (captured as int).</summary>
        public DynamicDictionary Match(string method, string path)
        {
            if (!string.Equals(method, Method, StringComparison.OrdinalIgnoreCase)) return null;
            var pattern = Segments(Path);
            var actual = Segments(path);
            if (pattern.Length != actual.Length) return null;
            var parameters = new DynamicDictionary();
            for (int i = 0; i < pattern.Length; i++)
            {
                string p = pattern[i], a = Uri.UnescapeDataString(actual[i]);
                if (p.StartsWith("{") && p.EndsWith("}"))
                {
                    var parts = p.Substring(1, p.Length - 2).Split(':');
                    if (parts.Length > 1 && parts[1] == "int")
                    {
                        int n;
                        if (!int.TryParse(a, out n)) return null;
                        parameters[parts[0]] = n;
                    }
                    else
                        parameters[parts[0]] = a;
                }
                else if (!string.Equals(p, a, StringComparison.OrdinalIgnoreCase))
                    return null;
            }
            return parameters;
        }
    }

    /// <summary>Collects the routes of one HTTP method: Get["path"] = parameters => result.</summary>
    public class RouteBuilder
    {
        private readonly string method;
        private readonly NancyModule module;

        public RouteBuilder(string method, NancyModule module)
        {
            this.method = method;
            this.module = module;
        }

        public Func<dynamic, dynamic> this[string path]
        {
            set { module.Routes.Add(new Route(method, path, value)); }
        }
    }

    public abstract class NancyModule
    {
        public List<Route> Routes { get; } = new List<Route>();
        public Request Request { get; set; }

        protected NancyModule() { }

        public RouteBuilder Get { get { return new RouteBuilder("GET", this); } }
        public RouteBuilder Post { get { return new RouteBuilder("POST", this); } }

        /// <summary>Starts a negotiated response; the host writes its model as JSON.</summary>
        public Negotiator Negotiate { get { return new Negotiator(); } }
    }
}
