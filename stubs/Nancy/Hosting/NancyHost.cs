// Stand-in for Nancy.Hosting.Self's NancyHost: serves the Nancy modules of the program's assemblies
// over HttpListener. Each request gets a new instance of the module whose route matches; the route's
// Negotiator is written back (its status code, content type and model as JSON).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using Nancy.Responses.Negotiation;
using Newtonsoft.Json;

namespace Nancy.Hosting.Self
{
    /// <summary>
    /// Unlike Nancy's self-host, which goes through its bootstrapper and picks the best-scoring
    /// route, this one takes the first matching route in the order the modules were found, with no
    /// Accept-based negotiation.
    /// </summary>
    public class NancyHost : IDisposable
    {
        private readonly Uri[] baseUris;
        private HttpListener listener;
        private List<Type> modules;

        public NancyHost(params Uri[] baseUris)
        {
            this.baseUris = baseUris;
        }

        /// <summary>The module types of the loaded assemblies and of those beside the program that reference Nancy.</summary>
        private static List<Type> FindModules()
        {
            var nancy = typeof(NancyModule).Assembly.GetName().Name;
            foreach (var file in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll").Concat(Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.exe")))
            {
                try
                {
                    var name = AssemblyName.GetAssemblyName(file);
                    if (AppDomain.CurrentDomain.GetAssemblies().Any(a => a.GetName().Name == name.Name)) continue;
                    Assembly.Load(name);
                }
                catch (Exception) { } // not a .NET assembly, or one that doesn't load here
            }
            var found = new List<Type>();
            foreach (var asm in AppDomain.CurrentDomain.GetAssemblies().Where(a => a.GetReferencedAssemblies().Any(r => r.Name == nancy)))
            {
                Type[] types;
                try { types = asm.GetTypes(); }
                catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
                found.AddRange(types.Where(t => typeof(NancyModule).IsAssignableFrom(t) && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null));
            }
            return found;
        }

        public void Start()
        {
            modules = FindModules();
            listener = new HttpListener();
            foreach (var uri in baseUris)
            {
                var prefix = uri.ToString();
                listener.Prefixes.Add(prefix.EndsWith("/") ? prefix : prefix + "/");
            }
            listener.Start();
            var thread = new Thread(Listen) { IsBackground = true };
            thread.Start();
        }

        public void Stop()
        {
            if (listener == null) return;
            listener.Close();
            listener = null;
        }

        public void Dispose()
        {
            Stop();
        }

        private void Listen()
        {
            var l = listener;
            while (l != null && l.IsListening)
            {
                HttpListenerContext context;
                try { context = l.GetContext(); }
                catch (Exception) { return; } // the listener was stopped
                ThreadPool.QueueUserWorkItem(_ => Handle(context));
            }
        }

        private string RelativePath(Uri url)
        {
            var path = url.AbsolutePath;
            foreach (var uri in baseUris)
            {
                var basePath = uri.AbsolutePath.TrimEnd('/');
                if (basePath.Length > 0 && path.StartsWith(basePath, StringComparison.OrdinalIgnoreCase))
                    return path.Substring(basePath.Length);
            }
            return path;
        }

        private void Handle(HttpListenerContext context)
        {
            var response = context.Response;
            int status;
            string contentType = "application/json", body = null;
            try
            {
                var method = context.Request.HttpMethod;
                var path = RelativePath(context.Request.Url);
                NancyModule module = null;
                Route route = null;
                DynamicDictionary parameters = null;
                foreach (var type in modules)
                {
                    var candidate = (NancyModule)Activator.CreateInstance(type);
                    foreach (var r in candidate.Routes)
                    {
                        parameters = r.Match(method, path);
                        if (parameters != null) { module = candidate; route = r; break; }
                    }
                    if (module != null) break;
                }
                if (module == null)
                {
                    // A miss gives 404 with an empty body, where Nancy serves its own error page.
                    status = (int)HttpStatusCode.NotFound;
                }
                else
                {
                    module.Request = new Request { Body = context.Request.InputStream };
                    // Only a Negotiator result is handled; a string or Response, which Nancy also
                    // accepts, fails this cast and comes back as 500.
                    var n = (Negotiator)route.Action(parameters);
                    status = (int)n.StatusCode;
                    contentType = n.ContentType;
                    if (n.Model != null) body = JsonConvert.SerializeObject(n.Model);
                }
            }
            catch (Exception e)
            {
                status = (int)HttpStatusCode.InternalServerError;
                contentType = "text/plain";
                // The exception's message goes back as plain text, where Nancy renders its 500
                // error page.
                body = e.GetBaseException().Message;
            }
            try
            {
                response.StatusCode = status;
                response.ContentType = contentType;
                var bytes = Encoding.UTF8.GetBytes(body ?? "");
                response.ContentLength64 = bytes.Length;
                response.OutputStream.Write(bytes, 0, bytes.Length);
                response.Close();
            }
            catch (Exception) { } // the client went away
        }
    }
}
