/*
 * Describes one activity of a student, identified by processo and school year: the activity's name
 * and id and a list of dates. Each date carries a day together with start and end values kept as
 * strings.
 */
using System;
using System.Collections.Generic;
using PAAServices;
using System.ServiceModel;
using PAAServices.Atividades;

namespace PAAServices.ExternalConnection
{
    public class StudentActivities
    {
        public string processo { get; set; }
        public int anoLetivo { get; set; }

        public string NomeAtividade { get; set; }
        public int IDAtividade { get; set; }
        public List<Data> lDatas { get; set; }

        public class Data
        {
            public DateTime data { get; set; }
            public string inicio { get; set; }
            public string termo { get; set; }

            public Data() { }
        }
    }
}
