// Stand-in for SisoDb's ISession: reads and writes the documents of the database on one open connection.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Linq.Expressions;
using SisoDb.Dynamic;
using SisoDb.Linq;

namespace SisoDb
{
    public interface ISession : IDisposable
    {
        ISisoQueryable<T> Query<T>() where T : class;
        T GetById<T>(object id) where T : class;
        IEnumerable<T> GetByIds<T>(params int[] ids) where T : class;
        /// <summary>Stores item as a new document and sets its id.</summary>
        ISession Insert<T>(T item) where T : class;
        ISession Update<T>(T item) where T : class;
        ISession DeleteByQuery<T>(Expression<Func<T, bool>> predicate) where T : class;
        ISession DeleteById<T>(object id) where T : class;
        /// <summary>The client the session runs its commands through (its driver sets their timeout).</summary>
        IDbClient DbClient { get; }
        /// <summary>The database the session belongs to.</summary>
        ISisoDatabase Db { get; }
    }

    internal class Session : ISession
    {
        private readonly SisoDatabase _db;
        private SqlConnection _cn;

        private readonly AdoDriver _driver = new AdoDriver();

        public Session(SisoDatabase db) { _db = db; DbClient = new DbClient(_driver); }

        public IDbClient DbClient { get; }
        public ISisoDatabase Db => _db;

        private SqlConnection Connection
        {
            get
            {
                if (_cn == null)
                {
                    _cn = _db.Open();
                    _driver.Attach(_cn);
                }
                return _cn;
            }
        }

        internal List<T> ReadAll<T>() where T : class =>
            StructureTable.For(typeof(T)).Read(Connection).Cast<T>().ToList();

        /// <summary>
        /// Every document of the type is read and then filtered and ordered in memory, whereas
        /// SisoDb turns the query into SQL run on the server.
        /// </summary>
        public ISisoQueryable<T> Query<T>() where T : class => new SisoQueryable<T>(ReadAll<T>);

        public T GetById<T>(object id) where T : class => GetByIds<T>(Convert.ToInt32(id)).FirstOrDefault();

        public IEnumerable<T> GetByIds<T>(params int[] ids) where T : class =>
            StructureTable.For(typeof(T)).Read(Connection, ids).Cast<T>().ToList();

        public ISession Insert<T>(T item) where T : class
        {
            StructureTable.For(typeof(T)).Insert(Connection, item);
            return this;
        }

        public ISession Update<T>(T item) where T : class
        {
            StructureTable.For(typeof(T)).Update(Connection, item);
            return this;
        }

        public ISession DeleteByQuery<T>(Expression<Func<T, bool>> predicate) where T : class
        {
            var table = StructureTable.For(typeof(T));
            foreach (var item in new SisoQueryable<T>(ReadAll<T>).Where(predicate).ToList())
                table.Delete(Connection, table.GetId(item));
            return this;
        }

        public ISession DeleteById<T>(object id) where T : class
        {
            StructureTable.For(typeof(T)).Delete(Connection, Convert.ToInt32(id));
            return this;
        }

        /// <summary>
        /// Closing the connection is all this stub does here, whereas SisoDb's session commits its
        /// transaction on dispose; each command of this stub takes effect as it runs.
        /// </summary>
        public void Dispose()
        {
            _cn?.Dispose();
            _cn = null;
        }
    }
}
