using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Script.Serialization;

namespace MilaLia.Avaliacoes.V3
{
    /// <summary>A grade: its value and description, the grade shown instead (NotaFantasia),
    /// whether it is a pass, the range it covers on the 0-100 scale, and the criterion (Rubrica) of
    /// the assessment instrument it grades, 1 unless told.</summary>
    public class Avaliacao : V2.Detalhe
    {
        public string NotaValor { get; set; }
        public string NotaDescricao { get; set; }
        public string NotaFantasia { get; set; }
        public bool NotaPositiva { get; set; }
        public double MinimoBase100 { get; set; }
        public double MaximoBase100 { get; set; }
        public int Rubrica { get; set; } = 1;

        /// <summary>The period of the grade: its moment.</summary>
        public string Periodo => Momento;

        /// <summary>The kind of grade: its activity.</summary>
        public string TipoRecurso => Actividade;

        /// <summary>The option group of the discipline, when Disciplina is a JSON object with idGrupo; else 0.</summary>
        public int Grupo => CampoDaDisciplina("idGrupo");

        /// <summary>The discipline type, when Disciplina is a JSON object with idTipo; else 0.</summary>
        public int Tipo => CampoDaDisciplina("idTipo");

        public bool IsForStudentAndRubric(object aluno, int rubrica)
        {
            return Aluno == Convert.ToString(aluno) && Rubrica == rubrica;
        }

        private int CampoDaDisciplina(string campo)
        {
            if (string.IsNullOrWhiteSpace(Disciplina) || !Disciplina.TrimStart().StartsWith("{")) return 0;
            try
            {
                var campos = new JavaScriptSerializer().Deserialize<Dictionary<string, object>>(Disciplina);
                var valor = campos.FirstOrDefault(c => string.Equals(c.Key, campo, StringComparison.OrdinalIgnoreCase)).Value;
                return valor == null ? 0 : Convert.ToInt32(valor);
            }
            catch (Exception e) when (e is ArgumentException || e is InvalidOperationException || e is FormatException)
            {
                return 0;
            }
        }
    }
}
