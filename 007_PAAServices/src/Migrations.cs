/*
 * Applies numbered data migrations for the PAA module, each one once. RunMigrations finds every
 * UpdateBase subclass in this assembly by reflection and keeps those numbered above the last
 * version stored under "PAA". It runs them in ascending order and records each one as it finishes.
 * V1 to V3 rewrite the stored questionnaires of each school year from 2014 on so that they match
 * QuestionarioService.QuestionarioDefault.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using MilaLia.Core;
using MilaLia.Core.Extensions.Data;
using MilaLia.Core.Shared;
using PAAServices.Questionarios;

namespace PAAServices
{
    public class Migrations
    {
        public static void Run()
        {
            UpdateBase.RunMigrations();
        }
    }

    /// <summary>
    /// Base for one migration step, where a subclass supplies a Description, a VersionNumber and a
    /// Run body. A new subclass with a parameterless constructor and a higher number is picked up
    /// with no registration.
    /// </summary>
    abstract class UpdateBase
    {
        protected abstract string Description { get; }
        protected abstract int VersionNumber { get; }
        protected abstract void Run();
        internal static void RunMigrations()
        {
            var last = VersionRegistry.GetLastVersion();
            // When no history is recorded, a new History object becomes the baseline, and every
            // migration numbered above its Version runs.
            if (last == null)
                last = new VersionedHistoryRegistry.History();


            Assembly currentAssembly = Assembly.GetExecutingAssembly();
            var baseType = typeof(UpdateBase);
            // Each subclass is instantiated only to read its number. With history at 1, the filter
            // drops V1 and the sort runs V2 and then V3.
            var versions = currentAssembly.GetTypes()
            .Where(t => t != baseType && baseType.IsAssignableFrom(t))
            .Select(t => (UpdateBase)Activator.CreateInstance(t))
                    .Where(m => m.VersionNumber > last.Version)
                    .OrderBy(m => m.VersionNumber)
                    .ToList();
            versions.ForEach(m =>
            {
                // Run comes before CreateVersion, so a migration that throws is not recorded and
                // ForEach stops. Earlier steps stay recorded, and the failed step is tried again
                // on the next run.
                m.Run();
                VersionRegistry.CreateVersion(m.Description, m.VersionNumber, "Inovar +AZ");
            }
            );
        }

        protected static VersionedHistoryRegistry VersionRegistry = new VersionedHistoryRegistry("PAA");
    }

    class V1 : UpdateBase
    {
        protected override string Description
        {
            get
            {
                return "Migrar questionario.";
            }
        }

        protected override int VersionNumber
        {
            get { return 1; }
        }


        /// <summary>
        /// For each year, copies the order, association, tooltip, text and answer type from the
        /// default definition onto every stored question with a matching questionnaire and question
        /// ID. Questions absent from the defaults keep their values.
        /// </summary>
        protected override void Run()
        {
            var pAnos = DataTables.Distinct(
                SQL.Q(BdItem.AbreEscola,
                    "select Ano from D_AnoLectivo where Ano >= 2014", SQL.EmptyParam), "Ano");

            foreach (var pAno in pAnos)
            {
                var defaultMigration = QuestionarioService.QuestionarioDefault();
                var questionarios = QuestionarioService.Get(pAno);
                foreach (var questionario in questionarios)
                {
                    foreach (var pergunta in questionario.Perguntas)
                    {
                        var update = defaultMigration.Find(x => x.ID == questionario.ID).Perguntas.Find(f => f.ID == pergunta.ID);
                        if (update == null) continue;
                        pergunta.Ordem = update.Ordem;
                        pergunta.IDAssociacao = update.IDAssociacao;
                        pergunta.ToolTip = update.ToolTip;
                        pergunta.Texto = update.Texto;
                        pergunta.TipoDeResposta = update.TipoDeResposta;
                    }
                }

                QuestionarioService.Save(questionarios, pAno);
            }
        }
    }

    class V2 : UpdateBase
    {
        protected override string Description 
        {
            get
            {
                return "Adiciona pergunta 'Alunos' ao questionario de Auto-Avaliação.";
            }
        }

        protected override int VersionNumber
        {
            get { return 2; }
        }

        
        /// <summary>
        /// Adds the default 'Alunos' question to a year's self-evaluation questionnaire only when
        /// its ID is missing, and saves only then, so a second run changes nothing.
        /// </summary>
        protected override void Run()
        {
            var pAnos = DataTables.Distinct(
                SQL.Q(BdItem.AbreEscola,
                    "select Ano from D_AnoLectivo where Ano >= 2014", SQL.EmptyParam), "Ano");

            var insertPergunta =
                QuestionarioService.QuestionarioDefault()
                    .First(x => x.ID == AutoAvaliacao.ID)
                    .Perguntas.First(f => f.ID == AutoAvaliacao.Alunos);

            foreach (var pAno in pAnos)
            {
                var questionarios = QuestionarioService.Get(pAno);
                var autoAvAux = questionarios.Find(x => x.ID == AutoAvaliacao.ID);
                List<Pergunta> perguntas = autoAvAux.Perguntas;

                if (!perguntas.Select(x => x.ID).ToList().Contains(insertPergunta.ID))
                {
                    perguntas.Add(insertPergunta);
                    QuestionarioService.Save(questionarios, pAno);
                }
            }
        }
    }

    class V3 : UpdateBase
    {
        protected override string Description
        {
            get
            {
                return "Adiciona pergunta 'Data de realização' ao questionario de Proposta e remove 'Dia de realização'.";
            }
        }

        protected override int VersionNumber
        {
            get { return 3; }
        }


        /// <summary>
        /// Adds the default 'Datas' question and drops any 'Dia' question in the same step. Years
        /// that already have Datas are skipped entirely, so any Dia question in them stays.
        /// </summary>
        protected override void Run()
        {
            var pAnos = DataTables.Distinct(
                SQL.Q(BdItem.AbreEscola,
                    "select Ano from D_AnoLectivo where Ano >= 2014", SQL.EmptyParam), "Ano");

            var insertPergunta =
                QuestionarioService.QuestionarioDefault()
                    .First(x => x.ID == Proposta.ID)
                    .Perguntas.First(f => f.ID == Proposta.Datas);

            foreach (var pAno in pAnos)
            {
                var questionarios = QuestionarioService.Get(pAno);
                var propostaAux = questionarios.Find(x => x.ID == Proposta.ID);
                List<Pergunta> perguntas = propostaAux.Perguntas;
                // The ID snapshot is taken before the Add, so the Dia check tests the
                // questionnaire as it was loaded.
                var perguntasInList = perguntas.Select(x => x.ID).ToList();
                if (!perguntasInList.Contains(insertPergunta.ID))
                {
                    perguntas.Add(insertPergunta);
                    if (perguntasInList.Contains(Proposta.Dia))
                        perguntas.RemoveAll(x => x.ID == Proposta.Dia);

                    QuestionarioService.Save(questionarios, pAno);
                }
            }
        }
    }
}
