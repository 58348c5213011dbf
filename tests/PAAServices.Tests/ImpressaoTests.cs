/*
 * Checks Textos.Get, which finds a print text line by a statistic's number and returns the line's
 * TextoDescription.
 */
using System.Collections.Generic;
using PAAServices.Impressao;
using Xunit;

namespace PAAServices.Tests
{
    public class ImpressaoTests
    {
        [Fact]
        public void APrintTextIsFoundByItsStatisticAndAMissingOneIsEmpty()
        {
            var textos = new Textos
            {
                Tipo = TipoTextos.PAA,
                Linhas = new List<Textos.Linha> { new Textos.Linha { IdEnum = 4, Descricao = "Calendarização", TextoDescription = "Por período." } }
            };

            // The line's IdEnum of 4 is matched by the calendarização statistic. Get returns the
            // description text, not the Descricao title.
            Assert.Equal("Por período.", textos.Get(TextosServices.ItemsEstatisticaPAA.grafico_calendarizacao));
            // A statistic with no line gives an empty string, not null.
            Assert.Equal("", textos.Get(TextosServices.ItemsEstatisticaPAA.tabela_objetivo_pe));
            // The two statistics share their numbers: the evaluation statistic 4 reads the same line.
            Assert.Equal("Por período.", textos.Get(TextosServices.ItemsEstatisticaAvaliacaoPAA.grafico_atv_previstas_por_ano_escolaridade));
        }
    }
}
