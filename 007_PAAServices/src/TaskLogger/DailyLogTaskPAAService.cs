/*
 * Keeps one dated record per task ID so a task runs at most once per calendar day. CanBeRunned
 * compares the stored TaskLife date with today, and Log stamps the current time once the stored
 * date is earlier. A task never logged gets a fresh record whose default TaskLife,
 * DateTime.MinValue, is always earlier. So it can run, and its record is inserted on its first
 * Log.
 */
using SisoDb;
using System;
using System.Linq;

namespace PAAServices.TaskLogger
{
    public class DailyLogTaskPAAService
    {
        /// <summary>
        /// Loga mesmo que a data do registo seja inferior ao dia de hoje
        /// </summary>
        public static void Log(String taskID)
        {
            using (ISession session = DB.GetSession())
            {
                var task = Get(taskID);

                // Only a date earlier than today triggers an update. A second Log on the same day
                // leaves the first time unchanged, and a stored future date is never overwritten.
                if (task.TaskLife.Date < DateTime.Now.Date)
                {
                    task.TaskID = taskID;
                    task.TaskLife = DateTime.Now;

                    Save(task);
                }
            }
        }

        /// <summary>
        /// Verifica se a task já foi logada no dia de hoje
        /// </summary>
        /// <param name="taskID"></param>
        public static Boolean CanBeRunned(String taskID)
        {
            if (Get(taskID).TaskLife.Date < DateTime.Now.Date)
            {
                return true;
            }

            return false;
        }


        private static void Save(DailyLogTaskPAA p)
        {
            using (ISession session = DB.GetSession())
            {
                if (p.IsNew())
                {
                    session.Insert(p);
                }
                else
                {
                    session.Update(p);
                }

            }
        }

        private static DailyLogTaskPAA Get(String id)
        {
            using (ISession session = DB.GetSession())
            {
                // If several rows share a TaskID, only the first one returned is used.
                var ps = session.Query<DailyLogTaskPAA>().Where(x => x.TaskID == id).ToList();

                if (ps.Count() == 0)
                {
                    return new DailyLogTaskPAA();
                }
                else
                {
                    return ps.First();
                }
            }
        }

    }

    public class DailyLogTaskPAA
    {
        public Int32 Id { get; set; }

        public String TaskID { get; set; }
        public DateTime TaskLife { get; set; }

        public Boolean IsNew()
        {
            return Id == 0;
        }
    }
}
