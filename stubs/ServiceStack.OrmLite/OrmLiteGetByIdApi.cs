// Stand-in for ServiceStack.OrmLite's GetById (OrmLite 3): the row with that primary key, which must exist.
using System;
using System.Data;

namespace ServiceStack.OrmLite
{
    public static class OrmLiteGetByIdApi
    {
        /// <summary>The row whose primary key is idValue; throws when there is none (GetByIdParam gives null).</summary>
        public static T GetById<T>(this IDbConnection db, object idValue) where T : new()
        {
            var row = db.GetByIdParam<T>(idValue);
            if (row == null) throw new ArgumentNullException(nameof(idValue), typeof(T).Name + " has no row with id " + idValue + ".");
            return row;
        }
    }
}
