/*
 * Imports classes and their students from an external source into stored Turma records, in two
 * passes. The first pass makes sure each school named in the input exists. It saves any missing
 * school and keeps a local list that includes the new ones. The second pass handles each input
 * class: it finds the stored Turma by ExternalID within the winga application, or starts a new
 * one. It then fills the Turma from the input, merges in new students and saves it through
 * TurmaService.
 */
using PAAServices.Anos;
using PAAServices.Escolas;
using PAAServices.Turmas;
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.ExternalConnection
{
    public class ClassImport
    {
        public class ImpTurma
        {
            public int ExternalID { get; set; }

            public string Nome { get; set; }

            public int AnoLetivo { get; set; }

            public int Ano { get; set; }

            public List<ImpAlunoNaTurma> Alunos { get; set; }

            public string Escola { get; set; }
        }

        public class ImpAlunoNaTurma
        {
            public int Processo { get; set; }

            public string Nome { get; set; }
        }

        public static void ImportClasses(List<PAAServices.ExternalConnection.ClassImport.ImpTurma> lTurmas)
        {
            // Schools are created for all distinct names before any class is checked, so a school
            // is added even if every class naming it is skipped later. For example, input schools
            // A, A and B give the names A and B.
            IEnumerable<string> schoolNames = (from x in lTurmas
                                               select x.Escola).Distinct<string>();
            List<Escola> lActualEscola = EscolaService.Get();
            using (IEnumerator<string> enumerator = schoolNames.GetEnumerator())
            {
                while (enumerator.MoveNext())
                {
                    string current = enumerator.Current;
                    if (lActualEscola.Find((Escola x) => x.Nome == current) == null)
                    {
                        Escola actEscola = EscolaService.Save(new Escola
                        {
                            Nome = current,
                            Sigla = ""
                        });
                        // Adding the saved school to the local list lets the class pass below find
                        // it by name without reloading schools.
                        lActualEscola.Add(actEscola);
                    }
                }
            }

            // Only the keys are read, as a set of valid level IDs; the display-order values are
            // not used here.
            var dicAnos = PAAServices.Anos.Level.All.ToDictionary(k => k.ID, v => v.OrdemDeVisualizacao);

            using (SisoDb.ISession dataBase = DB.GetSession())
            {
                foreach (PAAServices.ExternalConnection.ClassImport.ImpTurma aTurma in lTurmas)
                {
                    List<Turma> lDbTurmaq = (
                        from x in dataBase.Query<PAAServices.Turmas.Turma>().Where(x => x.ExternalID == aTurma.ExternalID && x.App == Application.winga).ToList()
                        select x).ToList();

                    Turma turmaToUpdate;
                    // If several stored classes share the ExternalID, only the first one returned
                    // is updated.
                    if (lDbTurmaq.Count == 0)
                    {
                        turmaToUpdate = new Turma();
                    }
                    else
                    {
                        turmaToUpdate = lDbTurmaq.First();
                    }
                    // A class is skipped entirely if its Ano is not a known level ID or its Escola
                    // is the empty string. Nothing is changed or saved, even for an existing
                    // record.
                    if (dicAnos.ContainsKey(aTurma.Ano) && aTurma.Escola != "")
                    {
                        turmaToUpdate.Ano = PAAServices.Anos.Level.GetLevelByID(aTurma.Ano);
                        turmaToUpdate.AnoLetivo = aTurma.AnoLetivo;
                        // Matches by exact name against the list built above; FirstOrDefault gives
                        // null if no school has that name.
                        turmaToUpdate.Escola = lActualEscola.FirstOrDefault((Escola x) => x.Nome == aTurma.Escola);
                        turmaToUpdate.Nome = aTurma.Nome;
                        turmaToUpdate.App = Application.winga;
                        turmaToUpdate.ExternalID = aTurma.ExternalID;
                        // Students are only added, matched by ExternalID against the input
                        // Processo. Existing students are neither renamed nor removed, so
                        // re-running the import with the same data adds no students.
                        foreach (ImpAlunoNaTurma aAluno in aTurma.Alunos)
                        {
                            if (turmaToUpdate.Alunos.Find((AlunoNaTurma x) => x.ExternalID == aAluno.Processo) == null)
                            {
                                // The number is kept twice: as the int ExternalID used for
                                // matching and as its string form in Processo, for example 1234
                                // and "1234".
                                turmaToUpdate.Alunos.Add(new AlunoNaTurma
                                {
                                    ExternalID = aAluno.Processo,
                                    Processo = System.Convert.ToString(aAluno.Processo),
                                    Nome = aAluno.Nome
                                });
                            }
                        }
                        TurmaService.Save(turmaToUpdate);
                    }
                }
            }
        }
    }
}
