/*
 * Holds the fixed IDs and the default question set of the activity evaluation filled in by its
 * proposer. ConfigInovar builds twelve active, non-deletable questions. Eight are tied through
 * IDAssociacao to questions of the proposal questionnaire (Proposta). The other four (degree of
 * achievement, positive and negative aspects, number of participants) have no association.
 */
using System.Collections.Generic;

namespace PAAServices.Questionarios
{
    public class AutoAvaliacao
    {
        /// <summary>
        /// AnalysisHelper uses this ID to find this questionnaire among a year's questionnaires.
        /// </summary>
        public static string ID = "ab49cfac-0059-4e9f-aea7-8b6435ae0291";
        public static string Nome = "Avaliação da atividade (proponente/dinamizador)";

        /// <summary>
        /// These question IDs are used as the Pergunta.ID values in ConfigInovar.
        /// </summary>
        public static string Grau = "b29c1c5f-2b7a-47d7-9ace-d2f8cfbb53ee";

        public static string ApetosPositivos = "79cf825f-3272-4729-ab11-8402279cf8c9";
        public static string ApetosNegativos = "25b6c027-551c-4ad0-a60f-460a350aec21";
        public static string NumParticipantes = "ea3aac8b-f53e-4bc5-8243-8685872631af";        
        

        public static string CalendarizacaoDaAtividade = "781f7750-3ab9-43f6-937d-e5f33d04e178";
        public static string ObjetivosDoProjetoEducativo = "0c899f8e-c3ea-49b0-8090-7220f3fbda4e";        
        public static string AnosDeEscolaridade = "ae2eb8b0-8c6e-43fb-be8c-52db2438e906";
        public static string Turmas = "bcf73a53-12a1-4d56-82ad-b20778e41e50";
        public static string Alunos = "2bdb621a-1914-4f41-b8ed-c73a7a2ef782";        
        public static string NomeAtividade = "6b887290-596b-469f-b434-a9e3d0d03deb";
        public static string DescricaoAtividade = "7e35be24-7ee0-44c9-85c3-ac5b4065ee33";
        public static string Dinamizadores = "8074174d-ff79-41c2-817d-f665dc3c04b0";

        /// <summary>
        /// Builds new Pergunta instances on each call, so a caller can change them without
        /// affecting later calls.
        /// </summary>
        public static List<Pergunta> ConfigInovar()
        {
            // IDAssociacao links this question to the Proposta question that has that ID.
            Pergunta nome = new Pergunta { Ativo = true, ID = NomeAtividade, Ordem = 1, IDAssociacao = Proposta.NomeAtividade, PodeSerApagado = false, Texto = "Nome da atividade", TipoDeResposta = TipoDeResposta.Texto, ToolTip = "" };
            Pergunta desc = new Pergunta { Ativo = true, ID = DescricaoAtividade, Ordem = 2, IDAssociacao = Proposta.DescricaoResumida, PodeSerApagado = false, Texto = "Descrição resumida da atividade, referindo finalidades/objetivos específicos", TipoDeResposta = TipoDeResposta.Texto, ToolTip = "" };
            // The multiple-choice questions here carry no OpcoesDeResposta; only Grau defines its
            // options inline.
            Pergunta pe = new Pergunta { Ativo = true, ID = ObjetivosDoProjetoEducativo, Ordem = 3, IDAssociacao = Proposta.ObjetivosProjEdu, PodeSerApagado = false, Texto = "Objetivos do Projeto Educativo (PE)", TipoDeResposta = TipoDeResposta.OpcaoMultipla, ToolTip = "" };
            // Ordem jumps from 3 to 5, so no question has Ordem 4.
            Pergunta din = new Pergunta { Ativo = true, ID = Dinamizadores, Ordem = 5, IDAssociacao = Proposta.Dinamizadores, PodeSerApagado = false, Texto = "Dinamizadores da atividade", TipoDeResposta = TipoDeResposta.OpcaoMultipla, ToolTip = "" };
            Pergunta ca = new Pergunta { Ativo = true, ID = CalendarizacaoDaAtividade, Ordem = 6, IDAssociacao = Proposta.Calendarizacao, PodeSerApagado = false, Texto = "Calendarização da atividade", TipoDeResposta = TipoDeResposta.OpcaoUnica, ToolTip = "" };
            Pergunta ae = new Pergunta { Ativo = true, ID = AnosDeEscolaridade, Ordem = 7, IDAssociacao = Proposta.AnosDeEscolaridade, PodeSerApagado = false, Texto = "Anos de escolaridade", TipoDeResposta = TipoDeResposta.OpcaoMultipla, ToolTip = "" };
            Pergunta tur = new Pergunta { Ativo = true, ID = Turmas, Ordem = 8, IDAssociacao = Proposta.Turmas, PodeSerApagado = false, Texto = "Turmas", TipoDeResposta = TipoDeResposta.OpcaoMultipla, ToolTip = "" };
            Pergunta alu = new Pergunta { Ativo = true, ID = Alunos, Ordem = 9, IDAssociacao = Proposta.Alunos, PodeSerApagado = false, Texto = "Alunos", TipoDeResposta = TipoDeResposta.OpcaoMultipla, ToolTip = "Usar apenas nas situações em que a atividade se destina a um grupo específico de alunos, de uma ou mais turmas." };

            // Offers five single-choice options, "1" to "5", each with its ID equal to its Valor.
            Pergunta grau = new Pergunta { Ativo = true, ID = Grau, Ordem = 10, OpcoesDeResposta = new List<OpcaoResposta>() { new OpcaoResposta { ID = "1", Valor = "1" }, new OpcaoResposta { ID = "2", Valor = "2" }, new OpcaoResposta { ID = "3", Valor = "3" }, new OpcaoResposta { ID = "4", Valor = "4" }, new OpcaoResposta { ID = "5", Valor = "5" } }, PodeSerApagado = false, Texto = "Grau de consecução dos objetivos", TipoDeResposta = TipoDeResposta.OpcaoUnica, ToolTip = "1 corresponde a 'Nenhum dos objetivos foi conseguido' e 5 a 'Superou as expetativas'." };
            Pergunta apPositivos = new Pergunta { Ativo = true, ID = ApetosPositivos, Ordem = 11, PodeSerApagado = false, Texto = "Aspetos positivos a destacar", TipoDeResposta = TipoDeResposta.Texto, ToolTip = "" };
            Pergunta apNegativos = new Pergunta { Ativo = true, ID = ApetosNegativos, Ordem = 12, PodeSerApagado = false, Texto = "Aspetos que correram menos bem e/ou que poderiam ser melhorados", TipoDeResposta = TipoDeResposta.Texto, ToolTip = "" };
            Pergunta numParticipantes = new Pergunta { Ativo = true, ID = NumParticipantes, Ordem = 13, PodeSerApagado = false, Texto = "Número de participantes", TipoDeResposta = TipoDeResposta.Numerico, ToolTip = "" };
            
            // The list order is not the Ordem order: numParticipantes (Ordem 13) comes fourth.
            // AnalysisHelper sorts by Ordem, so it shows it last, while code that keeps list order
            // sees it fourth.
            return new List<Pergunta>() { nome, desc, pe, numParticipantes, din, ca, ae, tur, alu, grau, apPositivos, apNegativos };
        }
    }
}
