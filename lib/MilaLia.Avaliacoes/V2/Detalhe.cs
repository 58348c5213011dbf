using System;
using MilaLia.Core.Shared;

namespace MilaLia.Avaliacoes.V2
{
    /// <summary>
    /// What every assessment record holds: who was assessed (Aluno, Matricula), where (AnoLectivo,
    /// Ano, Escola, Turma), in what (Disciplina, Modulo), when (Momento), in which activity
    /// (Actividade) and by whom (Professor, AplicacaoOrigem, Data). The keys are kept as text, as
    /// the applications give them: a number, a GUID or a JSON object.
    /// </summary>
    public class Detalhe
    {
        public int Id { get; set; }
        public int AnoLectivo { get; set; }
        public string Ano { get; set; }
        public string Escola { get; set; }
        public string Turma { get; set; }
        public string Aluno { get; set; }
        public string Matricula { get; set; }
        public string Disciplina { get; set; }
        public string Modulo { get; set; }
        public string Momento { get; set; }
        public string Actividade { get; set; }
        public string Professor { get; set; }
        public AppItem AplicacaoOrigem { get; set; }
        public DateTime Data { get; set; }
    }
}
