using System.Configuration;
using MilaLia.Core.Extensions;

namespace MilaLia.Core.Shared
{
    public static class Estabelecimento
    {
        /// <summary>The school used when none is chosen: appSettings "IDEstabelecimentoDefault", or the first one (1) when it is not set.</summary>
        public static int IDEstabelecimentoDefault
        {
            get { return ConfigurationManager.AppSettings["IDEstabelecimentoDefault"].As(1); }
        }
    }
}
