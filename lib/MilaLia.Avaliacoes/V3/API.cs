using System;
using System.Collections.Generic;
using System.Linq;
using MilaLia.Core.Shared;

namespace MilaLia.Avaliacoes.V3
{
    /// <summary>
    /// The assessments of every application, kept in the Avaliacoes database (tables Avaliacoes and
    /// AvaliacoesDescritivas). Records are saved under the user text given (who and from where) and
    /// tagged with the calling application when they name none; listings read the records of all
    /// applications, in the order they were first saved.
    /// </summary>
    public class API
    {
        private static readonly Tabela<Avaliacao> Avaliacoes = new Tabela<Avaliacao>("Avaliacoes");
        private static readonly Tabela<AvaliacaoDescritiva> Descritivas = new Tabela<AvaliacaoDescritiva>("AvaliacoesDescritivas");

        private readonly string utilizador;
        private readonly AppItem aplicacao;

        public API(string utilizador, AppItem aplicacao)
        {
            this.utilizador = utilizador ?? "";
            this.aplicacao = aplicacao;
        }

        /// <summary>Saves the grade (a new one when its Id is 0) and returns its Id, also set on it.</summary>
        public int GravarAvaliacao(Avaliacao avaliacao)
        {
            Completar(avaliacao);
            return Avaliacoes.Gravar(avaliacao, utilizador);
        }

        public void GravarAvaliacoes(IEnumerable<Avaliacao> avaliacoes)
        {
            foreach (var avaliacao in avaliacoes) GravarAvaliacao(avaliacao);
        }

        /// <summary>
        /// Saves the descriptive assessment and returns its Id. With substituirExistente, a new one
        /// (Id 0) takes the place of the record already kept for the same class, student, enrolment,
        /// discipline, moment and activity, instead of adding a second.
        /// </summary>
        public int GravarAvaliacaoDescritiva(AvaliacaoDescritiva avaliacao, bool substituirExistente)
        {
            Completar(avaliacao);
            if (avaliacao.Id == 0 && substituirExistente)
            {
                var existente = Descritivas.Listar(new Filtro().Igual("Turma", avaliacao.Turma).Igual("Aluno", avaliacao.Aluno)
                    .Igual("Matricula", avaliacao.Matricula).Igual("Disciplina", avaliacao.Disciplina)
                    .Igual("Momento", avaliacao.Momento).Igual("Actividade", avaliacao.Actividade)).FirstOrDefault();
                if (existente != null) avaliacao.Id = existente.Id;
            }
            return Descritivas.Gravar(avaliacao, utilizador);
        }

        public void ApagaAvaliacao(int id)
        {
            Avaliacoes.Apagar(id);
        }

        /// <summary>Whether any grade was given in the moment to one of the disciplines (offers) given.</summary>
        public bool ExisteAvaliacoes(string momento, IEnumerable<int> disciplinas)
        {
            return Avaliacoes.Existe(new Filtro().Igual("Momento", momento).Em("Disciplina", disciplinas?.Select(d => d.ToString())));
        }

        /// <summary>Whether the module (of the school year, when given) has any grade with a value.</summary>
        public bool ListarSeExistemNotasAoModulo(string modulo, string ano = null)
        {
            return Avaliacoes.Existe(new Filtro().Igual("Modulo", modulo).Igual("Ano", ano).Onde("isnull(NotaValor, '') <> ''"));
        }

        /// <summary>Every grade; of the school year, the activities and the students (aids) given, when given.</summary>
        public List<Avaliacao> ListarTodasAsAvaliacoes(int? anoLectivo = null, IEnumerable<string> tiposDeAvaliacao = null, IEnumerable<string> aids = null)
        {
            return Avaliacoes.Listar(new Filtro().Igual("AnoLectivo", anoLectivo).Em("Actividade", tiposDeAvaliacao).Em("Aluno", aids));
        }

        public List<Avaliacao> ListarAvaliacoesDaTurmaEDisciplina(string turma, string disciplina)
        {
            return Avaliacoes.Listar(new Filtro().Igual("Turma", turma).Igual("Disciplina", disciplina));
        }

        public List<Avaliacao> ListarAvaliacoesDaTurmaEDisciplinaEActividade(string turma, string disciplina, string actividade)
        {
            return Avaliacoes.Listar(new Filtro().Igual("Turma", turma).Igual("Disciplina", disciplina).Igual("Actividade", actividade));
        }

        public List<Avaliacao> ListarAvaliacoesDaTurmaDisciplinaMomentoActividade(string turma, string disciplina, string momento, string actividade)
        {
            return Avaliacoes.Listar(new Filtro().Igual("Turma", turma).Igual("Disciplina", disciplina).Igual("Momento", momento).Igual("Actividade", actividade));
        }

        public List<Avaliacao> ListarAvaliacoesDaTurmaMomentoActividade(string turma, string momento, string actividade)
        {
            return Avaliacoes.Listar(new Filtro().Igual("Turma", turma).Igual("Momento", momento).Igual("Actividade", actividade));
        }

        public List<Avaliacao> ListarAvaliacoesDaTurmaEActividades(string turma, IEnumerable<string> actividades)
        {
            return Avaliacoes.Listar(new Filtro().Igual("Turma", turma).Em("Actividade", actividades));
        }

        public List<Avaliacao> ListarAvaliacoesDasTurmasEMomentos(IEnumerable<string> turmas, IEnumerable<string> momentos, int anoLectivo)
        {
            return Avaliacoes.Listar(new Filtro().Em("Turma", turmas).Em("Momento", momentos).Igual("AnoLectivo", anoLectivo));
        }

        public List<Avaliacao> ListarAvaliacoesDoAlunoETurma(string aluno, string turma)
        {
            return Avaliacoes.Listar(new Filtro().Igual("Aluno", aluno).Igual("Turma", turma));
        }

        public List<Avaliacao> ListarAvaliacoesDoAlunoTurmaMomentoActividade(string aluno, string turma, string momento, string actividade)
        {
            return Avaliacoes.Listar(new Filtro().Igual("Aluno", aluno).Igual("Turma", turma).Igual("Momento", momento).Igual("Actividade", actividade));
        }

        public List<Avaliacao> ListarAvaliacoesDoAlunoTurmaMomentosAtividades(string turma, string aluno, IEnumerable<string> momentos, IEnumerable<string> actividades)
        {
            return Avaliacoes.Listar(new Filtro().Igual("Turma", turma).Igual("Aluno", aluno).Em("Momento", momentos).Em("Actividade", actividades));
        }

        public List<Avaliacao> ListarAvaliacoesDosAlunosDisciplinaAtividadesMomentos(string turma, IEnumerable<string> alunos, IEnumerable<string> momentos, string disciplina, IEnumerable<string> actividades)
        {
            return Avaliacoes.Listar(new Filtro().Igual("Turma", turma).Em("Aluno", alunos).Em("Momento", momentos).Igual("Disciplina", disciplina).Em("Actividade", actividades));
        }

        public List<Avaliacao> ListarAvaliacoesDasActividades(string aluno, IEnumerable<string> actividades)
        {
            return Avaliacoes.Listar(new Filtro().Igual("Aluno", aluno).Em("Actividade", actividades));
        }

        public List<AvaliacaoDescritiva> ListarAvaliacoesDescritivasDoAlunoDisciplinaMomentos(string turma, string aluno, string disciplina, IEnumerable<string> momentos, int anoLectivo, string actividade)
        {
            return Descritivas.Listar(new Filtro().Igual("Turma", turma).Igual("Aluno", aluno).Igual("Disciplina", disciplina)
                .Em("Momento", momentos).Igual("AnoLectivo", anoLectivo).Igual("Actividade", actividade));
        }

        /// <summary>A record that names no application or date gets the caller's and now.</summary>
        private void Completar(V2.Detalhe registo)
        {
            if (registo.AplicacaoOrigem == AppItem.none) registo.AplicacaoOrigem = aplicacao;
            if (registo.Data == default(DateTime)) registo.Data = DateTime.Now;
        }
    }
}
