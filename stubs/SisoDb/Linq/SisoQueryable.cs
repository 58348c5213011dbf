// Stand-in for SisoDb's LINQ querying: the predicates and order of a query are run over the documents read,
// in memory. A predicate that meets a missing (null) nested document does not match, as in SisoDb.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace SisoDb.Linq
{
    public class SisoQueryable<T> : ISisoQueryable<T> where T : class
    {
        private readonly Func<List<T>> _read;
        private readonly List<Func<T, bool>> _predicates = new List<Func<T, bool>>();
        private Func<IEnumerable<T>, IEnumerable<T>> _order = items => items;

        public SisoQueryable(Func<List<T>> read) { _read = read; }

        public ISisoQueryable<T> Where(Expression<Func<T, bool>> predicate)
        {
            _predicates.Add(predicate.Compile());
            return this;
        }

        public ISisoQueryable<T> OrderBy<TKey>(Expression<Func<T, TKey>> key)
        {
            var k = key.Compile();
            _order = items => items.OrderBy(k);
            return this;
        }

        public List<T> ToList() => _order(_read().Where(x => _predicates.All(p => Matches(p, x)))).ToList();

        public IEnumerable<T> ToEnumerable() => ToList();

        public int Count() => ToList().Count;

        public bool Any(Expression<Func<T, bool>> predicate) => Where(predicate).Count() > 0;

        public T FirstOrDefault() => ToList().FirstOrDefault();

        private static bool Matches(Func<T, bool> predicate, T item)
        {
            try { return predicate(item); }
            catch (NullReferenceException) { return false; }
        }
    }
}
