/*
 * Loads, saves and deletes stored Grafico chart definitions, and turns activity or questionnaire
 * answers into InfoGrafico chart rows. Every builder reads the answers under the question key in
 * the chart's Opcao1 (categories) and, for multi-column charts, Opcao2 (series), collects the
 * distinct ValorText values, and fills one dictionary of counts or percentages per category.
 * Tipologia barrasAbsolutas yields raw counts; other types yield count times 100 over a total
 * answer count, and Undefined counts as absolute only in the single-column builders. The methods
 * share no state: each opens its own session or works only on the lists passed in.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Collections;
using PAAServices.Atividades;
using PAAServices.PlanosAnuais;
using ServiceStack.OrmLite;
using SisoDb;
using SisoDb.Dynamic;

namespace PAAServices.Graficos
{
    public class GraficosService
    {
        // obter todos os graficos
        public static List<Grafico> Get(int userID, OrigemGrafico origem)
        {
            using (var session = DB.GetSession())
            {
                // Only the userID filter goes to the query; the Origem filter runs on the loaded
                // list, so all of the user's charts are read before those of other origins are
                // dropped. The Select(x => x) and the second ToList only copy the list.
                return session.Query<Grafico>()
                    .Where(x => x.userID == userID)
                    .ToList()
                    .Select(x => x)
                    .ToList()
                    .FindAll(x => x.Origem == origem);
            }
        }
        
        // guardar
        public static Grafico Save(Grafico g) {
            using (var session = DB.GetSession())
            {
                // IsNew decides between insert and update; the same instance g is returned to the
                // caller either way.
                if (g.IsNew()) {
                    session.Insert(g);
                } else {
                    session.Update(g);
                }
            }
            return g;
        }

        // apagar
        public static void Delete(Grafico g) {
            using (var session = DB.GetSession())
            {
                // Only g.Id is used, so other field values on g have no effect on what is deleted.
                session.DeleteByQuery<Grafico>(x => x.Id == g.Id);
            }
        }

        // gerar dados de grafico eixo multicoluna
        public static List<InfoGrafico> GetMultiColumnData(Grafico g, List<Atividade> lAtividades, List<ObjetivoPlanoAnual> objectivos)
        {
            List<InfoGrafico> lRes = new List<InfoGrafico>();
            
            // A null activity list gives an empty result instead of an exception; an empty list
            // also gives an empty result because no categories are found.
            if (lAtividades == null) return lRes;

            // Pools the Opcao2 answers of every activity, passing an empty list as the default for
            // activities lacking that key. Its size is the percentage divisor, so percentages are
            // shares of all series answers, not of activities.
            var lAllAnalises = lAtividades.SelectMany(x => x.GetAnalysisData(false).Try(g.Opcao2, new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>())).ToList();

            var lCategories = lAtividades
                .SelectMany(x => x.GetAnalysisData(false).Try(g.Opcao1, new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>()))
                .Select(x => x.ValorText).Distinct();

            // Distinct uses ordinal string equality, so answers that differ only in case or
            // accents become separate series.
            var lSeries = lAllAnalises.Select(x => x.ValorText).Distinct();

            // When a key is the educational-project objectives question, labels switch from the
            // answer text to the Sigla of the objective whose Descricao matches; unmatched texts
            // keep their own text. objectivos is only read when a flag is set.
            var useSiglaObjCat = g.Opcao1 == PAAServices.Questionarios.Proposta.ObjetivosProjEdu;
            var useSiglaObjSerie = g.Opcao2 == PAAServices.Questionarios.Proposta.ObjetivosProjEdu;

            // para cada categoria 1 linha em c3
            foreach (var cat in lCategories)
            {
                // linhas em c3, ou colunas, ou campos em DicValues
                var dic = new Dictionary<string, double>();

                // Every series is tested for every category, so the work grows with categories ×
                // series × activities, and GetAnalysisData(false) is called again for each
                // activity in each pair.
                foreach (var serie in lSeries)
                {   
                    // pode ser sigla de objetivo
                    string catId = serie;
                    if (useSiglaObjSerie) {
                        // If two series texts map to the same Sigla, the later one overwrites the
                        // earlier value in dic.
                        var objCat = objectivos.Find(x => x.Descricao == serie);
                        if (objCat != null) catId = objCat.Sigla;
                    }

                    // todas as atividades que tem a opcao1 = cat e opcao2 = serie
                    var lAtiv = lAtividades.FindAll(
                            x => x.GetAnalysisData(false).ContainsKey(g.Opcao1) && x.GetAnalysisData(false)[g.Opcao1].Count() > 0 && x.GetAnalysisData(false)[g.Opcao1].Select(f => f.ValorText).Contains(cat) && 
                                x.GetAnalysisData(false).ContainsKey(g.Opcao2) && x.GetAnalysisData(false)[g.Opcao2].Count() > 0 && x.GetAnalysisData(false)[g.Opcao2].Select(f => f.ValorText).Contains(serie)   
                        ).ToList();
                    
                    // Undefined goes to the percentage branch here. Example: 5 pooled Opcao2
                    // answers and 2 activities holding both cat and serie give 2 * 100 / 5 = 40.
                    if (g.Tipologia == TipoGrafico.barrasAbsolutas) 
                    {
                        // é contagem
                        dic[catId] = lAtiv.Count();
                    } else {
                        // percentagem
                        dic[catId] = lAtiv.Count() * 100f / lAllAnalises.Count();
                    }

                }

                // o nome da série, em c3...
                string lblObjCat = cat;
                if (useSiglaObjCat) {
                    var objCat = objectivos.Find(x => x.Descricao == cat);
                    if (objCat != null) lblObjCat = objCat.Sigla;
                }

                // FieldName stays empty for multi-column rows; the series keys live only in
                // DicValues.
                lRes.Add(new InfoGrafico() { SerieName = lblObjCat, FieldName = "", DicValues = dic });
            }

            return lRes;
        }

        /// <summary>
        /// Single-axis version for activities: one row per distinct Opcao1 answer, each holding one
        /// value keyed by the category label.
        /// </summary>
        public static List<InfoGrafico> GetSingleColumnData(Grafico g, List<Atividade> lAtividades, List<ObjetivoPlanoAnual> objectivos)
        {
            List<InfoGrafico> lRes = new List<InfoGrafico>();
            
            if (lAtividades == null) return lRes;

            // The divisor is the count of all Opcao1 answers, so an activity with two answers adds
            // two to it but at most one to any category count. Example: activities A [x, y] and B
            // [x] give 3 answers; x counts 2, so 2 * 100 / 3 ≈ 66.7.
            var lAllAnalises = lAtividades.SelectMany(x => x.GetAnalysisData(false).Try(g.Opcao1, new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>())).ToList();

            var lCategories = lAtividades
                .SelectMany(x => x.GetAnalysisData(false).Try(g.Opcao1, new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>()))
                .Select(x => x.ValorText).Distinct();

            var useSiglaObjCat = g.Opcao1 == PAAServices.Questionarios.Proposta.ObjetivosProjEdu;

            // para cada categoria 1 linha em c3
            foreach (var cat in lCategories)
            {
                // linhas em c3, ou colunas, ou campos em DicValues
                var dic = new Dictionary<string, double>();

                // pode ser sigla de objetivo
                string catId = cat;
                if (useSiglaObjCat) {
                    var objCat = objectivos.Find(x => x.Descricao == cat);
                    if (objCat != null) catId = objCat.Sigla;
                }

                // todas as atividades que tem a opcao1 = cat
                var lAtiv = lAtividades.FindAll(
                        x => x.GetAnalysisData(false).ContainsKey(g.Opcao1) && x.GetAnalysisData(false)[g.Opcao1].Count() > 0 && 
                            x.GetAnalysisData(false)[g.Opcao1].Select(f => f.ValorText).Contains(cat)  
                    ).ToList();
                
                // Undefined is treated like absolute counts here, unlike in the multi-column
                // builders.
                if (g.Tipologia == TipoGrafico.barrasAbsolutas ||  g.Tipologia == TipoGrafico.Undefined) 
                {
                    // é contagem
                    dic[catId] = lAtiv.Count();
                } else {
                    // percentagem
                    dic[catId] = lAtiv.Count() * 100f / lAllAnalises.Count();
                }

                // SerieName and FieldName both carry the label, which is the Sigla when a matching
                // objective was found.
                lRes.Add(new InfoGrafico() { SerieName = catId, FieldName = catId, DicValues = dic });
            }

            return lRes;
        }

        // gerar dados de grafico eixo multicoluna
        // categorias sao as perguntas (x.Respostas) e 
        // series cada linha é os diferentes valores dessas perguntas
        public static List<InfoGrafico> GetMultiColumnData(Grafico g, List<StudentResponse> lRespostas)
        {
            List<InfoGrafico> lRes = new List<InfoGrafico>();
            
            if (lRespostas == null) return lRes;

            // Same pooling as the activity version, reading each response's Respostas dictionary
            // directly; labels are never replaced by objective Siglas here.
            var lAllAnalises = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao2, new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>())).ToList();

            var lCategories = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao1, new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>()))
                .Select(x => x.ValorText).Distinct();

            var lSeries = lAllAnalises.Select(x => x.ValorText).Distinct();

            // para cada categoria 1 linha em c3
            foreach (var cat in lCategories)
            {
                // linhas em c3, ou colunas, ou campos em DicValues
                var dic = new Dictionary<string, double>();

                foreach (var serie in lSeries)
                {   
                    // todas as atividades que tem a opcao1 = cat e opcao2 = serie
                    var lAtiv = 
                        lRespostas.FindAll(
                            x => x.Respostas.ContainsKey(g.Opcao1) && x.Respostas[g.Opcao1].Count() > 0 && x.Respostas[g.Opcao1].Select(f => f.ValorText).Contains(cat) &&  
                                x.Respostas.ContainsKey(g.Opcao2) && x.Respostas[g.Opcao2].Count() > 0 && x.Respostas[g.Opcao2].Select(f => f.ValorText).Contains(serie) 
                        ).ToList();
                    
                    // Example: 10 Opcao2 answers in total and 3 responses holding both cat and
                    // serie give dic[serie] = 3 * 100 / 10 = 30; keys are the raw series texts.
                    if (g.Tipologia == TipoGrafico.barrasAbsolutas) 
                    {
                        // é contagem
                        dic[serie] = lAtiv.Count();
                    } else {
                        // percentagem
                        dic[serie] = lAtiv.Count() * 100f / lAllAnalises.Count();
                    }

                }

                // The raw category text is the row name.
                lRes.Add(new InfoGrafico() { SerieName = cat, FieldName = "", DicValues = dic });
            }

            return lRes;
        }

        // gerar dados de grafico eixo multicoluna
        // categorias sao as perguntas (x.Respostas) e 
        // series cada linha é os diferentes valores dessas perguntas
        public static List<InfoGrafico> GetMultiColumnData(Grafico g, List<AvaliacaoParticipanteNaoAluno> lRespostas)
        {
            List<InfoGrafico> lRes = new List<InfoGrafico>();
            
            if (lRespostas == null) return lRes;

            // The body matches the StudentResponse overload line for line; only the respondent
            // element type differs.
            var lAllAnalises = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao2, new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>())).ToList();

            var lCategories = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao1, new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>()))
                .Select(x => x.ValorText).Distinct();

            var lSeries = lAllAnalises.Select(x => x.ValorText).Distinct();

            // para cada categoria 1 linha em c3
            foreach (var cat in lCategories)
            {
                // linhas em c3, ou colunas, ou campos em DicValues
                var dic = new Dictionary<string, double>();

                foreach (var serie in lSeries)
                {   
                    // todas as atividades que tem a opcao1 = cat e opcao2 = serie
                    var lAtiv = 
                        lRespostas.FindAll(
                            x => x.Respostas.ContainsKey(g.Opcao1) && x.Respostas[g.Opcao1].Count() > 0 && x.Respostas[g.Opcao1].Select(f => f.ValorText).Contains(cat) &&  
                                x.Respostas.ContainsKey(g.Opcao2) && x.Respostas[g.Opcao2].Count() > 0 && x.Respostas[g.Opcao2].Select(f => f.ValorText).Contains(serie) 
                        ).ToList();
                    
                    if (g.Tipologia == TipoGrafico.barrasAbsolutas) 
                    {
                        // é contagem
                        dic[serie] = lAtiv.Count();
                    } else {
                        // percentagem
                        dic[serie] = lAtiv.Count() * 100f / lAllAnalises.Count();
                    }

                }

                lRes.Add(new InfoGrafico() { SerieName = cat, FieldName = "", DicValues = dic });
            }

            return lRes;
        }

        /// <summary>
        /// Single-axis version for student responses, where each response contributes only its
        /// first Opcao1 answer.
        /// </summary>
        public static List<InfoGrafico> GetSingleColumnData(Grafico g, List<StudentResponse> lRespostas)
        {
            List<InfoGrafico> lRes = new List<InfoGrafico>();
            
            if (lRespostas == null) return lRes;

            // Take(1) keeps only the first Opcao1 answer of each response, so the total equals the
            // number of responses that answered. The query is lazy and is re-run by each later
            // ToList and Count.
            var lAllAnalises = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao1, new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>()).Take(1));

            var lCategories = lAllAnalises.Select(x => x.ValorText)
                .Distinct();

            // para cada categoria 1 linha em c3
            foreach (var cat in lCategories)
            {
                // linhas em c3, ou colunas, ou campos em DicValues
                var dic = new Dictionary<string, double>();

                // Matching ignores accents and case while the Distinct above does not: answers
                // "Sim" and "SIM" become two categories, each counting both answers.
                var lAtiv = lAllAnalises.ToList().FindAll(x => x.ValorText.StripAccents().ToUpper() == cat.StripAccents().ToUpper());
                    
                // Example: 4 responses answered and 3 of them answered "Sim", so the percentage is
                // 3 * 100 / 4 = 75.
                if (g.Tipologia == TipoGrafico.barrasAbsolutas ||  g.Tipologia == TipoGrafico.Undefined) 
                {
                    // é contagem
                    dic[cat] = lAtiv.Count();
                } else {
                    // percentagem
                    dic[cat] = lAtiv.Count() * 100f / lAllAnalises.Count();
                }

                // The answer text serves as both the row name and the field name.
                lRes.Add(new InfoGrafico() { SerieName = cat, FieldName = cat, DicValues = dic });
            }

            return lRes;
        }

        public static List<InfoGrafico> GetSingleColumnData(Grafico g, List<AvaliacaoParticipanteNaoAluno> lRespostas)
        {
            List<InfoGrafico> lRes = new List<InfoGrafico>();
            
            if (lRespostas == null) return lRes;

            // All Opcao1 answers are kept here, with no Take(1), so respondents with several
            // answers enlarge the divisor.
            var lAllAnalises = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao1, new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>()));

            var lCategories = lAllAnalises.Select(x => x.ValorText).Distinct();

            // para cada categoria 1 linha em c3
            foreach (var cat in lCategories)
            {
                // linhas em c3, ou colunas, ou campos em DicValues
                var dic = new Dictionary<string, double>();

                // Counts respondents by exact ValorText match. Example: A [x, y], B [x] and C [z]
                // give 4 answers; x has 2 respondents, so 2 * 100 / 4 = 50.
                var lAtiv = lRespostas.FindAll(x => x.Respostas.ContainsKey(g.Opcao1) && 
                                                     x.Respostas[g.Opcao1].Count() > 0 && 
                                                     x.Respostas[g.Opcao1].Select(f => f.ValorText).Contains(cat) 
                );

                if (g.Tipologia == TipoGrafico.barrasAbsolutas ||  g.Tipologia == TipoGrafico.Undefined) 
                {
                    // é contagem
                    dic[cat] = lAtiv.Count();
                } else {
                    // percentagem
                    dic[cat] = lAtiv.Count() * 100f / lAllAnalises.Count();
                }

                lRes.Add(new InfoGrafico() { SerieName = cat, FieldName = cat, DicValues = dic });
            }

            return lRes;
        }

    }
}
