/*
 * Turns the stored school data into demonstration data in place. Schools are renamed first. Then,
 * for each school year, every class has its students' names cut to at most two words plus a marker
 * and is saved. Every activity returned for that year has its Alunos, Escolas and Dinamizadores
 * questionnaire answers rewritten the same way and its history replaced, and is then saved. Last,
 * every row of the user-names table is cut to its first word in one batched update.
 */
using System.Collections.Generic;
using PAAServices.Atividades;
using PAAServices.AnosLetivos;
using PAAServices.Questionarios;
using MilaLia.Core.Extensions.Linq;
using MilaLia.Core.Extensions.Data;
using MilaLia.Core.Shared;
using System;
using PAAServices.Turmas;
using static PAAServices.Questionarios.PerguntaComRespostas;
using PAAServices.Escolas;
using System.Data;
using MilaLia.Core;

namespace PAAServices.Auxilio
{
    public class ClearDataToShow
    {
        public void clear()
        {
            /* Escolas */
            List<Escola> escolas = EscolaService.Get();
            // Counter for the new school names. It advances for every school that has a name,
            // renamed or not, so with three schools where the second already holds the marker, the
            // others become 1 and 3.
            int i = 1;
            foreach(Escola row in escolas)
            {
                if(row.Nome != null)
                {
                    if (!row.Nome.Contains("demonstração"))
                    {
                        row.Nome = "Escola demonstração " + i;
                        EscolaService.Save(row);
                    }
                    i = i + 1;
                }
            }

            List<AnoLetivo> anosLetivos = AnoLetivoService.Get();
            List<Turma> turmas;
            List<Atividade> atividadesPassadas;

            //Loop anos letivos
            foreach (AnoLetivo row in anosLetivos)
            {
                turmas = TurmaService.Get(row.AnoLetivoInteiro);

                /* Turma */
                foreach (Turma row1 in turmas)
                {
                    foreach (AlunoNaTurma aluno in row1.Alunos)
                    {
                        // Names that already hold the marker are left alone, so a second run does
                        // not append it again.
                        if (!aluno.Nome.Contains("Demostração"))
                        {
                            string[] name = aluno.Nome.Split(' ');
                            // Keeps the first two words and appends the marker: "Ana Maria Silva"
                            // becomes "Ana Maria Demostração", and the single word "Ana" becomes
                            // "Ana Demostração".
                            if (name.Length >= 2)
                            {
                                aluno.Nome = name[0] + " " + name[1] + " " + "Demostração";
                            }
                            if (name.Length == 1)
                            {
                                aluno.Nome = name[0] + " " + "Demostração";
                            }
                        }
                    }
                    TurmaService.Save(row1);
                }

                atividadesPassadas = AtividadeService.GetAllData(row.AnoLetivoInteiro, false);
                Dictionary<string, List<Resposta>> questionario;
                List<Resposta> respostas;

                /* Atividades */
                foreach (Atividade row1 in atividadesPassadas)
                {
                    // A fresh dictionary per activity holds only the answer lists found below, so
                    // categories the activity lacks are not passed to ApplyQuestionario.
                    questionario = new Dictionary<string, List<Resposta>>();
                    /* Alunos */
                    if (row1.Questionario.ContainsKey(Proposta.Alunos))
                    {
                        respostas = row1.Questionario[Proposta.Alunos];
                        foreach (Resposta resposta in respostas)
                        {
                            if (!resposta.ValorText.Contains("Demostração"))
                            {
                                string[] name = resposta.ValorText.Split(' ');
                                if (name.Length >= 2)
                                {
                                    resposta.ValorText = name[0] + " " + name[1] + " " + "Demostração";
                                }
                                if (name.Length == 1)
                                {
                                    resposta.ValorText = name[0] + " " + "Demostração";
                                }

                            }
                        }
                        questionario[Proposta.Alunos] = respostas;
                    }

                    /* Escolas */
                    if (row1.Questionario.ContainsKey(Proposta.Escolas))
                    {
                        respostas = row1.Questionario[Proposta.Escolas];
                        foreach (Resposta resposta in respostas)
                        {
                            // Every school answer without the marker collapses to the first
                            // demonstration school name.
                            if (!resposta.ValorText.Contains("Demostração"))
                            {
                                resposta.ValorText = "Escola demonstração 1";
                            }
                        }
                        questionario[Proposta.Escolas] = respostas;
                    }

                    /* Dinamizadores */
                    if (row1.Questionario.ContainsKey(Proposta.Dinamizadores))
                    {
                        respostas = row1.Questionario[Proposta.Dinamizadores];
                        foreach (Resposta resposta in respostas)
                        {
                            if (!resposta.ValorText.Contains("Demostração"))
                            {
                                string[] name = resposta.ValorText.Split(' ');
                                if (name.Length >= 2)
                                {
                                    resposta.ValorText = name[0] + " " + name[1] + " " + "Demostração";
                                }
                                if (name.Length == 1)
                                {
                                    resposta.ValorText = name[0] + " " + "Demostração";
                                }

                            }
                        }
                        questionario[Proposta.Dinamizadores] = respostas;
                    }

                    // Drops the real history and leaves one placeholder entry before the activity
                    // is saved.
                    row1.ListaHistorico = new List<RegistoHistorico>();
                    row1.ListaHistorico.Add(new RegistoHistorico
                    {
                        LogText = "Nesta linha irá mostrar um histórico de todas as ações efetuadas a esta atividade."
                    });
                    row1.ApplyQuestionario(questionario, "Anonimato");
                    AtividadeService.Save(row1);
                }
            }
            // Reads every row of the user-names table; each row becomes one update statement
            // appended to query_nomes.
            var ds = SQL.Q(InovarBD.Adotar, "select * from NomesUtilizadores");

            string query_nomes = "";
            
            foreach (DataRow r in ds.Rows)
            {
                // Split always returns at least one element, so n[0] exists; only the first word
                // is kept, so "Ana Silva" becomes "Ana".
                var n = r.Try("Nome").Split(' ');
                int id = r.Try("PK_NomeUtilizador", 0);
                // Single quotes are doubled so the name stays one SQL string literal, and each
                // statement ends with a semicolon so all of them run as one batch.
                query_nomes = query_nomes + "update NomesUtilizadores set Nome = '" + n[0].Replace("'", "''") + "' where PK_NomeUtilizador = " + id + "; ";


            }
            
            // Skipped when the table is empty, so no empty command is sent.
            if (query_nomes != "")
                SQL.X(InovarBD.Adotar , query_nomes);
        }
    }
}
