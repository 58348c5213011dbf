/*
 * Loads or builds the per-year text block for one text type and moment, and keeps its lines in
 * step with the statistic enums declared here. Get reads stored Textos and creates an unsaved one
 * when none matches. It then appends a blank line for each enum value whose number is missing and
 * flags every line as chart or not through isGrafic. Save then inserts or updates that same
 * object. Lines are matched to enum members only by their integer IdEnum.
 */
using MilaLia.Core.Extensions;
using PAAServices.Graficos;
using PAAServices.Impressao;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace PAAServices.Impressao
{
    public class TextosServices
    {
        /// <summary>
        /// Returns a Textos that is not written back here, even when it is new or has had lines
        /// added; the caller must pass it to Save to keep them.
        /// </summary>
        public static Textos Get(int anoLetivo, TipoTextos tipoTxt, int idMomento)
        {
            using (var db = DB.GetSession())
            {
                // Only the year filter runs in the query; type and moment are filtered in memory
                // after ToList, and the first match wins if several rows share the same year, type
                // and moment.
                var txt = db.Query<Textos>().Where(x=>x.AnoLetivo == anoLetivo).ToList().Where(x => x.Tipo == tipoTxt && x.Momento == idMomento).FirstOrDefault();

                //se não exister, vamos criar os textos
                if (txt == null)
                {
                    txt = new Textos();
                    txt.AnoLetivo = anoLetivo;
                    txt.Tipo = tipoTxt;
                    txt.Momento = idMomento;
                    // An empty list, so the loops below add a line for every enum member of a
                    // fresh object.
                    txt.Linhas = new List<Textos.Linha>();
                }

                //verificar elementos que faltam na lista? e previnir o aparecimeto de novas enums
                var items = txt.Linhas.Select(x => x.IdEnum).Distinct().ToList();


                //PAA
                if (tipoTxt == TipoTextos.PAA)
                {
                    // Values already in items are skipped, so existing lines keep their text, and
                    // missing ones are appended after them in enum order. Example: stored IdEnum 0
                    // and 4 give items {0, 4}, so 1, 2, 3 and 5 to 9 are added, ten lines in all.
                    foreach (ItemsEstatisticaPAA value in Enum.GetValues(typeof(ItemsEstatisticaPAA)))
                    {
                        if (!items.Contains((int)value))
                        {
                            var l1 = new Textos.Linha();
                            l1.IdEnum = (int)value;
                            l1.Descricao = value.GetDescription();
                            // Starts empty; only Descricao carries the enum label.
                            l1.TextoDescription = "";
                            txt.Linhas.Add(l1);
                        }
                    }
                    // Runs over every line, old and new, so isGraph is recomputed on each Get for
                    // stored lines too; an IdEnum outside the enum still casts without error and
                    // simply yields false.
                    txt.Linhas.ForEach(x => { x.isGraph = isGrafic((ItemsEstatisticaPAA)x.IdEnum); });
                }


                // Same steps with the evaluation enum; any other TipoTextos value gets no lines
                // added and leaves isGraph as loaded.
                if (tipoTxt == TipoTextos.PAAAvaliacao)
                {
                    foreach (ItemsEstatisticaAvaliacaoPAA value in Enum.GetValues(typeof(ItemsEstatisticaAvaliacaoPAA)))
                    {
                        if (!items.Contains((int)value))
                        {
                            var l1 = new Textos.Linha();
                            l1.IdEnum = (int)value;
                            l1.Descricao = value.GetDescription();
                            l1.TextoDescription = "";
                            txt.Linhas.Add(l1);
                        }
                    }
                    txt.Linhas.ForEach(x => { x.isGraph = isGrafic((ItemsEstatisticaAvaliacaoPAA)x.IdEnum); });
                }


                return txt;

            }
        }

        /// <summary>
        /// Chooses insert or update from a.IsNew and returns the same instance it was given.
        /// </summary>
        public static Textos Save(Textos a)
        {

            using (var db = DB.GetSession())
            {
                if (a.IsNew())
                {
                    
                    db.Insert(a);
                }
                else
                {
                    db.Update(a);
                }

            }
            return a;
        }

        /// <summary>
        /// Member numbers are what Get stores in IdEnum, so renumbering or reusing one would attach
        /// saved texts to a different item; the Description attribute holds each item's label.
        /// </summary>
        public enum ItemsEstatisticaPAA
        {
            [Description("Visão global por categoria/modalidade")] tabela_categoria_modalidade = 0,
            [Description("Visão global por objetivos do Projeto Educativo")] tabela_objetivo_pe = 1,
            [Description("Visão global por estrutura/área")] tabela_estrutura_area = 2,
            [Description("Visão global por ano de escolaridade")] tabela_ano_escolaridade = 3,
            [Description("Calendarização")] grafico_calendarizacao = 4,
            [Description("Público-alvo")] grafico_publico_alvo = 5,
            [Description("Distribuição ao longo do tempo por categoria/modalidade")] grafico_longo_do_ano_categoria_modalidade = 6,
            [Description("Distribuição ao longo do tempo por estrutura/área")] grafico_longo_do_ano_estrutura_area = 7,
            [Description("Distribuição ao longo do tempo por ano de escolaridade")] grafico_longo_do_ano_ano_escolaridade = 8,
            [Description("Distribuição ao longo do tempo por público-alvo")] grafico_longo_do_ano_publico_alvo = 9,



        }

        /// <summary>
        /// Same numbering rule as above; per isGrafic, 7 to 11 are tables and the rest charts.
        /// </summary>
        public enum ItemsEstatisticaAvaliacaoPAA
        {
            [Description("Atividades previstas por momento de realização")] grafico_atv_previstas_por_momento_realizacao = 0,
            [Description("Atividades previstas por estrutura/área")] grafico_atv_previstas_por_estrutura_area = 1,
            [Description("Atividades previstas por categoria/modalidade")] grafico_atv_previstas_por_categoria_modalidade = 2,
            [Description("Atividades previstas por público-alvo")] grafico_atv_previstas_por_publico_alvo = 3,
            [Description("Atividades previstas por ano de escolaridade")] grafico_atv_previstas_por_ano_escolaridade = 4,
            [Description("Grau de consecução global")] grafico_grau_consecusao_global = 5,
            [Description("Grau de consecução por momento de realização")] grafico_grau_consecusao_momento_realizacao = 6,
            [Description("Grau de consecução por estrutura/área")] tabela_grau_consecusao_estrutura_area = 7,
            [Description("Grau de consecução por categoria/modalidade")] tabela_grau_consecusao_categoria_modalidade = 8,
            [Description("Grau de consecução por público-alvo")] tabela_grau_consecusao_publico_alvo = 9,
            [Description("Grau de consecução por ano de escolaridade")] tabela_grau_consecusao_ano_escolaridade = 10,
            [Description("Grau de consecução por objetivo do Projeto Educativo")] tabela_grau_consecusao_objetivos_pe = 11,
            [Description("Homólogo por momento de realização")] grafico_homologo_momento_realizacao = 12,
            [Description("Homólogo por público-alvo")] grafico_homologo_publico_alvo_h = 13,
            [Description("Homólogo por estrutura/área")] grafico_homologo_estrutura_area = 14,
            [Description("Homólogo por categoria/modalidade")] grafico_homologo_categoria_modalidade = 15,
            [Description("Homólogo por público-alvo ao longo dos anos")] grafico_homologo_publico_alvo_v = 16,
            [Description("Homólogo por ano de escolaridade")] grafico_homologo_ano_escolaridade = 17,
            [Description("Homólogo por objetivo do Projeto Educativo")] grafico_homologo_objetivo_pe = 18,
            [Description("Homólogo por grau de consecução")] grafico_homologo_grau = 19,


        }

        /// <summary>
        /// True for members 4 to 9; the four tabela_ members 0 to 3 give false. Example: IdEnum 5,
        /// grafico_publico_alvo, is true.
        /// </summary>
        private static bool isGrafic (ItemsEstatisticaPAA i)
        {
            return (new ItemsEstatisticaPAA[] { ItemsEstatisticaPAA.grafico_calendarizacao,

            ItemsEstatisticaPAA.grafico_publico_alvo,
            ItemsEstatisticaPAA.grafico_longo_do_ano_categoria_modalidade,
            ItemsEstatisticaPAA.grafico_longo_do_ano_estrutura_area,
            ItemsEstatisticaPAA.grafico_longo_do_ano_ano_escolaridade,
            ItemsEstatisticaPAA.grafico_longo_do_ano_publico_alvo }).Contains(i);
        }

        /// <summary>
        /// True for 0 to 6 and 12 to 19; 7 to 11 give false, so IdEnum 8,
        /// tabela_grau_consecusao_categoria_modalidade, is flagged as not a graph.
        /// </summary>
        private static bool isGrafic(ItemsEstatisticaAvaliacaoPAA i)
        {
           return (new ItemsEstatisticaAvaliacaoPAA[] { ItemsEstatisticaAvaliacaoPAA.grafico_atv_previstas_por_momento_realizacao,

            ItemsEstatisticaAvaliacaoPAA.grafico_atv_previstas_por_estrutura_area,
            ItemsEstatisticaAvaliacaoPAA.grafico_atv_previstas_por_categoria_modalidade,
            ItemsEstatisticaAvaliacaoPAA.grafico_atv_previstas_por_publico_alvo,
            ItemsEstatisticaAvaliacaoPAA.grafico_atv_previstas_por_ano_escolaridade,
            ItemsEstatisticaAvaliacaoPAA.grafico_grau_consecusao_global,
            ItemsEstatisticaAvaliacaoPAA.grafico_grau_consecusao_momento_realizacao, 
            ItemsEstatisticaAvaliacaoPAA.grafico_homologo_momento_realizacao, 
            ItemsEstatisticaAvaliacaoPAA.grafico_homologo_publico_alvo_h, 
            ItemsEstatisticaAvaliacaoPAA.grafico_homologo_estrutura_area,
            ItemsEstatisticaAvaliacaoPAA.grafico_homologo_categoria_modalidade ,
            ItemsEstatisticaAvaliacaoPAA.grafico_homologo_publico_alvo_v, 
            ItemsEstatisticaAvaliacaoPAA.grafico_homologo_ano_escolaridade,
            ItemsEstatisticaAvaliacaoPAA.grafico_homologo_objetivo_pe,
            ItemsEstatisticaAvaliacaoPAA.grafico_homologo_grau
           }).Contains(i);
        }



    }


  



}
