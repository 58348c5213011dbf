using System;
using System.Data;
using System.IO;
using Gizmox.WebGUI.Common.Resources;

namespace MilaLia.Gizmox.Common
{
	/// <summary>
	/// A resource (an image, a file) kept in a database: the subclass gives the connection and the
	/// reader for a qualifier (the handle's name), whose first row holds the bytes in a column
	/// named Content.
	/// </summary>
	public abstract class DatabaseResourceHandle : ResourceHandle
	{
		protected DatabaseResourceHandle()
		{
		}

		protected DatabaseResourceHandle(string qualifier) : base(qualifier)
		{
		}

		protected abstract IDbConnection GetConnection();

		protected abstract IDataReader GetDataReader(IDbConnection connection, string qualifier);

		/// <summary>Whether the web host serves the resource only to a signed-in session.</summary>
		protected virtual bool UseAuthentication
		{
			get { return true; }
		}

		protected override Stream OpenStream()
		{
			using (var connection = GetConnection())
			{
				connection.Open();
				using (var reader = GetDataReader(connection, Name))
				{
					if (!reader.Read()) return null;
					var content = reader["Content"];
					return content == DBNull.Value ? null : new MemoryStream((byte[])content, false);
				}
			}
		}
	}
}
