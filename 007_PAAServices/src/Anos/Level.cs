/*
 * Defines a closed catalogue of school levels as static Level instances, each with a short and a
 * long name, a numeric ID, a minimum merit value and a display order. The grouped arrays such as
 * All and AnosBasico reference those same instances, and the lookup methods filter All by ID. ID
 * order and display order differ, so each caller must choose which one it sorts or compares by.
 */
using System.Collections.Generic;
using System.Linq;
using PAAServices;

namespace PAAServices.Anos
{
	public class Level
	{
		#region metodos especiais
		/// <summary>
		/// Minimum merit value given to years 1.º to 9.º; the pre-school levels P3 to P6 get 0
		/// instead.
		/// </summary>
		public const double RATEEXCELENCEELEMENTARY = 4;
		/// <summary>
		/// Used for 10.º to 12.º and for every CEF, Voc, EFA and Creche level.
		/// </summary>
		public const double RATEEXCELENCESECUNDARY = 16.5;

		/// <summary>
		/// Private, so no level can be created outside this class and the static fields below are
		/// the whole set.
		/// </summary>
		private Level(string nomeReduzido, string nomeLongo, int id, double minimoNotaMerito, int ordemVisualizacao)
		{
			this.NomeReduzido = nomeReduzido;
			this.NomeLongo = nomeLongo;
			this.ID = id;
			this.MinimoNotaMerito = minimoNotaMerito;
			this.OrdemDeVisualizacao = ordemVisualizacao;
		}
		#endregion

		#region propriedades
		/// <summary>
		/// The fields are public and not readonly, and the properties have setters, so a change to
		/// a level's data is seen through every array and lookup that holds the same instance.
		/// </summary>
		public static Level P3 = new Level("P3", "Pre 3", 1, 0, 0);
		public static Level P4 = new Level("P4", "Pre 4", 2, 0, 1);
		public static Level P5 = new Level("P5", "Pre 5", 3, 0, 2);
		public static Level P6 = new Level("P6", "Pre 6", 4, 0, 3);
		public static Level Y1 = new Level("1.º", "1.º Ano", 5, RATEEXCELENCEELEMENTARY, 4);
		public static Level Y2 = new Level("2.º", "2.º Ano", 6, RATEEXCELENCEELEMENTARY, 5);
		public static Level Y3 = new Level("3.º", "3.º Ano", 7, RATEEXCELENCEELEMENTARY, 6);
		public static Level Y4 = new Level("4.º", "4.º Ano", 8, RATEEXCELENCEELEMENTARY, 7);
		public static Level Y5 = new Level("5.º", "5.º Ano", 9, RATEEXCELENCEELEMENTARY, 8);
		public static Level Y6 = new Level("6.º", "6.º Ano", 10, RATEEXCELENCEELEMENTARY, 9);
		public static Level Y7 = new Level("7.º", "7.º Ano", 11, RATEEXCELENCEELEMENTARY, 10);
		public static Level Y8 = new Level("8.º", "8.º Ano", 12, RATEEXCELENCEELEMENTARY, 11);
		public static Level Y9 = new Level("9.º", "9.º Ano", 13, RATEEXCELENCEELEMENTARY, 12);
		public static Level Y10 = new Level("10.º", "10.º Ano", 14, RATEEXCELENCESECUNDARY, 13);
		public static Level Y11 = new Level("11.º", "11.º Ano", 15, RATEEXCELENCESECUNDARY, 14);
		public static Level Y12 = new Level("12.º", "12.º Ano", 16, RATEEXCELENCESECUNDARY, 15);
		/// <summary>
		/// CEF IDs jump from 16 to 18, so no level has ID 17 and GetLevelByID(17) returns null.
		/// </summary>
		public static Level CEF_1A_1 = new Level("1.º CEF 1A", "CEF 1A - 1", 18, RATEEXCELENCESECUNDARY, 16);
		public static Level CEF_1A_2 = new Level("2.º CEF 1A", "CEF 1A - 2", 19, RATEEXCELENCESECUNDARY, 17);
		public static Level CEF_1B = new Level("1.º CEF 1B", "CEF 1B", 20, RATEEXCELENCESECUNDARY, 18);

		public static Level CEF_2_1 = new Level("1.º CEF 2", "CEF 2 - 1", 21, RATEEXCELENCESECUNDARY, 19);
		public static Level CEF_2_2 = new Level("2.º CEF 2", "CEF 2 - 2", 22, RATEEXCELENCESECUNDARY, 20);

		public static Level CEF_3 = new Level("1.º CEF 3", "CEF 3", 23, RATEEXCELENCESECUNDARY, 21);

		/// <summary>
		/// IDs skip from 23 to 42 here, with 39 to 41 taken by the Creche levels, so ID order does
		/// not follow the grouping.
		/// </summary>
		public static Level CEF_5_1 = new Level("1.º CEF 5", "CEF 5 - 1", 42, RATEEXCELENCESECUNDARY, 22);
		public static Level CEF_5_2 = new Level("2.º CEF 5", "CEF 5 - 2", 43, RATEEXCELENCESECUNDARY, 23);

		public static Level CEF_6 = new Level("1.º CEF 6", "CEF 6", 44, RATEEXCELENCESECUNDARY, 24);

		public static Level CEF_4 = new Level("1.º CEF 4", "CEF 4", 47, RATEEXCELENCESECUNDARY, 25);

		/// <summary>
		/// Display order jumps from 25 to 33 here.
		/// </summary>
		public static Level Voc_2 = new Level("Voc 2", "Voc 2", 48, RATEEXCELENCESECUNDARY, 33);
        public static Level Voc_2_1 = new Level("Voc 2 - 1", "Voc 2 - 1", 50, RATEEXCELENCESECUNDARY, 34);
        public static Level Voc_2_2 = new Level("Voc 2 - 2", "Voc 2 - 2", 51, RATEEXCELENCESECUNDARY, 35);

		/// <summary>
		/// Voc_3 has display order 39, after Voc_3_3x at 38, although its ID 49 is below the IDs 52
		/// to 56 of the levels around it.
		/// </summary>
		public static Level Voc_3 = new Level("Voc 3", "Voc 3", 49, RATEEXCELENCESECUNDARY, 39);
		public static Level Voc_3_1 = new Level("Voc 3 - 1", "Voc 3 - 1", 52, RATEEXCELENCESECUNDARY, 36);
		public static Level Voc_3_2 = new Level("Voc 3 - 2", "Voc 3 - 2", 53, RATEEXCELENCESECUNDARY, 37);
		/// <summary>
		/// Same names and display order as Voc_3_1 but ID 54, so only the ID tells the two apart.
		/// </summary>
		public static Level Voc_3_1x = new Level("Voc 3 - 1", "Voc 3 - 1", 54, RATEEXCELENCESECUNDARY, 36); 
		public static Level Voc_3_2x = new Level("Voc 3 - 2", "Voc 3 - 2", 55, RATEEXCELENCESECUNDARY, 37);
		public static Level Voc_3_3x = new Level("Voc 3 - 3", "Voc 3 - 3", 56, RATEEXCELENCESECUNDARY, 38);


		public static Level Voc_Sec_1_1 = new Level("Voc Sec 1 - 1", "Voc Sec 1 - 1", 57, RATEEXCELENCESECUNDARY, 40);

		public static Level Voc_Sec_2_1 = new Level("Voc Sec 2 - 1", "Voc Sec 2 - 1", 58, RATEEXCELENCESECUNDARY, 41);
		public static Level Voc_Sec_2_2 = new Level("Voc Sec 2 - 2", "Voc Sec 2 - 2", 59, RATEEXCELENCESECUNDARY, 42);

		public static Level Voc_Sec_3_1 = new Level("Voc Sec 3 - 1", "Voc Sec 3 - 1", 60, RATEEXCELENCESECUNDARY, 43);
		public static Level Voc_Sec_3_2 = new Level("Voc Sec 3 - 2", "Voc Sec 3 - 2", 61, RATEEXCELENCESECUNDARY, 44);
		public static Level Voc_Sec_3_3 = new Level("Voc Sec 3 - 3", "Voc Sec 3 - 3", 62, RATEEXCELENCESECUNDARY, 45);

		public static Level EFA = new Level("EFA", "EFA", 104, RATEEXCELENCESECUNDARY, 49);

		/// <summary>
		/// The negative display orders put the Creche levels before P3 (order 0), but their IDs 39
		/// to 41 place them after the early CEF levels in any ID comparison.
		/// </summary>
		public static Level CrecheC0 = new Level("Creche C0", "Creche C0", 39, RATEEXCELENCESECUNDARY, -3);
		public static Level CrecheC1 = new Level("Creche C1", "Creche C1", 40, RATEEXCELENCESECUNDARY, -2);
		public static Level CrecheC2 = new Level("Creche C2", "Creche C2", 41, RATEEXCELENCESECUNDARY, -1);

		/// <summary>
		/// Declared after every level field because static initializers run in textual order; moved
		/// above them, this array would hold nulls. All three lookup methods search only this
		/// array.
		/// </summary>
		public static readonly Level[] All = new Level[] { CrecheC0, CrecheC1, CrecheC2, P3, P4, P5, P6, Y1, Y2, Y3, Y4, Y5, Y6, Y7, Y8, Y9, Y10, Y11, Y12, CEF_1A_1, CEF_1A_2, CEF_1B, CEF_2_1, CEF_2_2, CEF_3, CEF_5_1, CEF_5_2, CEF_6, CEF_4, Voc_2, Voc_2_1, Voc_2_2, Voc_3_1, Voc_3_2, Voc_3_1x, Voc_3_2x, Voc_3_3x, Voc_3, Voc_Sec_1_1, Voc_Sec_2_1, Voc_Sec_2_2, Voc_Sec_3_1, Voc_Sec_3_2, Voc_Sec_3_3, EFA };
		public static readonly Level[] AnosPre = new Level[] { P3, P4, P5, P6 };
		public static readonly Level[] AnosBasico = new Level[] { Y1, Y2, Y3, Y4, Y5, Y6, Y7, Y8, Y9 };
		public static readonly Level[] AnosSecundario = new Level[] { Y10, Y11, Y12 };
		/// <summary>
		/// Holds the same three levels as AnosSecundario.
		/// </summary>
		public static readonly Level[] AnosProfissional = new Level[] { Y10, Y11, Y12 };
		public static readonly Level[] AnosCEF = new Level[] { CEF_1A_1, CEF_1A_2, CEF_1B, CEF_2_1, CEF_2_2, CEF_3, CEF_5_1, CEF_5_2, CEF_6, CEF_4 };
		public static readonly Level[] AnosVoc = new Level[] { Voc_2, Voc_2_1, Voc_2_2, Voc_3_1, Voc_3_2, Voc_3_1x, Voc_3_2x, Voc_3_3x, Voc_3, Voc_Sec_1_1, Voc_Sec_2_1, Voc_Sec_2_2, Voc_Sec_3_1, Voc_Sec_3_2, Voc_Sec_3_3 };

		public string NomeReduzido { get; set; }
		public string NomeLongo { get; set; }
		public int ID { get; set; }

		/// <summary>
		/// Valor que em média equivale à nota mínima para se usar Med/Int
		/// </summary>
		public double MinimoNotaMerito { get; set; }

		/// <summary>
		/// O critério de ordenação nas páginas de Turma e Ano (PreTurma)
		/// </summary>
		public int OrdemDeVisualizacao { get; set; }

		#endregion

		#region métodos públicos

		/// <summary>
		/// Compares IDs, not display order: for Y1 (ID 5) it returns P3 to P6, while the Creche
		/// levels (IDs 39 to 41) are left out even though they are shown first. A null argument
		/// throws.
		/// </summary>
		public static List<Level> GetLevelsBelow(Level ano)
		{
			return Level.All.Where(x => x.ID < ano.ID).ToList();
		}

		/// <summary>
		/// Inclusive ID range returned in the order of All: Y10 (14) to CEF_1A_1 (18) gives Y10,
		/// Y11, Y12 and CEF_1A_1. If first has the higher ID the list is empty.
		/// </summary>
		public static List<Level> GetLevelsBetween(Level first, Level last)
		{
			return Level.All.Where(x => x.ID >= first.ID && x.ID <= last.ID).ToList();
		}

		public static Level GetLevelByID(int id)
		{
			// Returns null when no level has the ID, for example 17.
			return Level.All.ToList().FirstOrDefault(x => x.ID == id);
		}
		#endregion
	}
}
