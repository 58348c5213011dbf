// Stand-in for Nancy 1.x model binding (Nancy.ModelBinding): Bind<T>() reads the request's JSON body.
using System;
using System.IO;
using Newtonsoft.Json;

namespace Nancy.ModelBinding
{
    public static class ModuleExtensions
    {
        public static T Bind<T>(this NancyModule module)
        {
            var body = module.Request?.Body;
            var text = body == null ? "" : new StreamReader(body).ReadToEnd();
            // As Nancy does, an empty body binds to a new instance with its defaults.
            return string.IsNullOrWhiteSpace(text) ? Activator.CreateInstance<T>() : JsonConvert.DeserializeObject<T>(text);
        }
    }
}
