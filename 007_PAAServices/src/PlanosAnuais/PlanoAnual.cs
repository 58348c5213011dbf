/*
 * Holds one annual plan for an AnoLetivo. It carries a name and flags for accepting proposals and
 * evaluations and for being open to consultation and the calendar. It also holds attachment ids,
 * objectives, recovered multi-year proposal mappings, plan texts in two layouts, evaluation texts
 * and a string-to-string equivalence map. Optional start and end dates cover three periods.
 */
using System;
using System.Collections.Generic;

namespace PAAServices.PlanosAnuais
{
    public class PlanoAnual
    {
        public int Id { get; set; }
        
        public string Nome { get; set; }

        public bool AceitaPropostas { get; set; }

        public bool AceitaAvaliacoes { get; set; }

        public bool DisponovelParaConsulta { get; set; }

        public bool DisponovelParaCalendario { get; set; }

        public int AnoLetivo { get; set; }

        public List<int> Anexos { get; set; }

        public List<ObjetivoPlanoAnual> Objetivos { get; set; }

        public List<PropostaPlurianualRecuperada> PropostaRecuperadas { get; set; }

        public List<TextoPlano> TextosPAA { get; set; }
        
        public List<TextoPlano2019> TextosPAA2019 { get; set; }

        public List<TextoPlano> TextosAvaliacaoPAA { get; set; }

        public Dictionary<string, string> EquivalenciasPAA { get; set; }

        public bool EnviarNotificacoes { get; set; }

        public DateTime? inicio1p { get; set; }
        public DateTime? inicio2p { get; set; }
        public DateTime? inicio3p { get; set; }
        public DateTime? fim1p { get; set; }
        public DateTime? fim2p { get; set; }
        public DateTime? fim3p { get; set; }

        /// <summary>
        /// Every collection starts empty, so callers can add to it without null checks.
        /// </summary>
        public PlanoAnual()
        {
            TextosPAA = new List<TextoPlano>();
            TextosPAA2019 = new List<TextoPlano2019>();
            TextosAvaliacaoPAA = new List<TextoPlano>();
            Anexos = new List<int>();
            Objetivos = new List<ObjetivoPlanoAnual>();
            PropostaRecuperadas = new List<PropostaPlurianualRecuperada>();
            EquivalenciasPAA = new Dictionary<string, string>();
        }

        /// <summary>
        /// Id 0 marks a plan that has not been saved yet.
        /// </summary>
        public bool IsNew()
        {
            return Id == 0;
        }
    }
}
