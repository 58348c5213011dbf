/*
 * A log entry grouped by GroupId, holding a time, an author and a text value. Id 0 marks an entry
 * not yet stored, which decides between insert and update on save.
 */
using InovarDal;
using SisoDb;
using System;

namespace PAAServices.Log
{
    public class Log
    {
        public int Id { get; set; }

        public string GroupId { get; set; }

        public DateTime data { get; set; }

        public string by { get; set; }

        public string value { get; set; }

        public bool IsNew()
        {
            if (Id == 0)
                return true;
            return false;
        }

        public Log(string groupId, DateTime data, string by, string val)
        {
            GroupId = groupId;
            this.data = data;
            this.by = by;
            this.value = val;
        }
    }
}
