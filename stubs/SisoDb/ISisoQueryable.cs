// Stand-in for SisoDb's ISisoQueryable<T>: the query of one document type that ISession.Query<T>() starts.
using System;
using System.Collections.Generic;
using System.Linq.Expressions;

namespace SisoDb
{
    public interface ISisoQueryable<T> where T : class
    {
        ISisoQueryable<T> Where(Expression<Func<T, bool>> predicate);
        ISisoQueryable<T> OrderBy<TKey>(Expression<Func<T, TKey>> key);
        List<T> ToList();
        IEnumerable<T> ToEnumerable();
        int Count();
        bool Any(Expression<Func<T, bool>> predicate);
        T FirstOrDefault();
    }
}
