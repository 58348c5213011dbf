Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabFeriados table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabFeriado
		Inherits ActiveRecord(Of TabFeriado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema first, so that defaults and the new-record state have a column
		''' list to work on. Then it applies the default values, and MarkNew flags the instance as
		''' new rather than loaded from a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. ForceDefaults
		''' runs only when the flag is True. When the flag is False, the record is marked new with
		''' no defaults applied at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' This is the single path through which the constructors that want default values reach
		''' SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its key value after the schema is in place. MarkNew is not
		''' called here, so the record's state comes from the load rather than being forced to new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value. Pass one of the Columns names, such as
		''' Columns.AnoCivil, so the name lines up with a ColumnName in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema accessor call this first. It only delegates to
		''' GetTableSchema, whose IsSchemaInitialized guard keeps repeated calls from rebuilding the
		''' table description.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is still Nothing. This lets CreateQuery and
		''' the typed column accessors work even if no record has been constructed yet.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the table description once per type and publishes it twice: in BaseSchema for
		''' this class, and in the "SubSonicProviderPessoal" provider under the table name. The
		''' order of the Columns.Add calls fixes the positional indexes that the typed column
		''' accessors rely on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabFeriados", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				Dim colvarFeriadoMunicipal As New TableSchema.TableColumn(schema)
				colvarFeriadoMunicipal.ColumnName = "FeriadoMunicipal"
				colvarFeriadoMunicipal.DataType = DbType.Boolean
				colvarFeriadoMunicipal.MaxLength = 0
				colvarFeriadoMunicipal.AutoIncrement = False
				colvarFeriadoMunicipal.IsNullable = True
				colvarFeriadoMunicipal.IsPrimaryKey = False
				colvarFeriadoMunicipal.IsForeignKey = False
				colvarFeriadoMunicipal.IsReadOnly = False
				schema.Columns.Add(colvarFeriadoMunicipal)

				' The key is auto-incremented and not nullable, so a new record normally leaves it
				' unset and the database supplies the value on insert.
				Dim colvarPk_TabFeriado As New TableSchema.TableColumn(schema)
				colvarPk_TabFeriado.ColumnName = "PK_TabFeriado"
				colvarPk_TabFeriado.DataType = DbType.Int32
				colvarPk_TabFeriado.MaxLength = 0
				colvarPk_TabFeriado.AutoIncrement = True
				colvarPk_TabFeriado.IsNullable = False
				colvarPk_TabFeriado.IsPrimaryKey = True
				colvarPk_TabFeriado.IsForeignKey = False
				colvarPk_TabFeriado.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabFeriado)

				Dim colvarFeriadoFixo As New TableSchema.TableColumn(schema)
				colvarFeriadoFixo.ColumnName = "FeriadoFixo"
				colvarFeriadoFixo.DataType = DbType.Boolean
				colvarFeriadoFixo.MaxLength = 0
				colvarFeriadoFixo.AutoIncrement = False
				colvarFeriadoFixo.IsNullable = True
				colvarFeriadoFixo.IsPrimaryKey = False
				colvarFeriadoFixo.IsForeignKey = False
				colvarFeriadoFixo.IsReadOnly = False
				schema.Columns.Add(colvarFeriadoFixo)

				Dim colvarDataFeriado As New TableSchema.TableColumn(schema)
				colvarDataFeriado.ColumnName = "DataFeriado"
				colvarDataFeriado.DataType = DbType.DateTime
				colvarDataFeriado.MaxLength = 0
				colvarDataFeriado.AutoIncrement = False
				colvarDataFeriado.IsNullable = True
				colvarDataFeriado.IsPrimaryKey = False
				colvarDataFeriado.IsForeignKey = False
				colvarDataFeriado.IsReadOnly = False
				schema.Columns.Add(colvarDataFeriado)

				' This is the only text column. Its property applies no fallback value when the
				' column is null.
				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarAnulaSab As New TableSchema.TableColumn(schema)
				colvarAnulaSab.ColumnName = "AnulaSab"
				colvarAnulaSab.DataType = DbType.Boolean
				colvarAnulaSab.MaxLength = 0
				colvarAnulaSab.AutoIncrement = False
				colvarAnulaSab.IsNullable = True
				colvarAnulaSab.IsPrimaryKey = False
				colvarAnulaSab.IsForeignKey = False
				colvarAnulaSab.IsReadOnly = False
				schema.Columns.Add(colvarAnulaSab)

				Dim colvarAnulaDom As New TableSchema.TableColumn(schema)
				colvarAnulaDom.ColumnName = "AnulaDom"
				colvarAnulaDom.DataType = DbType.Boolean
				colvarAnulaDom.MaxLength = 0
				colvarAnulaDom.AutoIncrement = False
				colvarAnulaDom.IsNullable = True
				colvarAnulaDom.IsPrimaryKey = False
				colvarAnulaDom.IsForeignKey = False
				colvarAnulaDom.IsReadOnly = False
				schema.Columns.Add(colvarAnulaDom)

				Dim colvarFeriadoNacional As New TableSchema.TableColumn(schema)
				colvarFeriadoNacional.ColumnName = "FeriadoNacional"
				colvarFeriadoNacional.DataType = DbType.Boolean
				colvarFeriadoNacional.MaxLength = 0
				colvarFeriadoNacional.AutoIncrement = False
				colvarFeriadoNacional.IsNullable = True
				colvarFeriadoNacional.IsPrimaryKey = False
				colvarFeriadoNacional.IsForeignKey = False
				colvarFeriadoNacional.IsReadOnly = False
				schema.Columns.Add(colvarFeriadoNacional)

				' Assigned only after all nine columns are added. The Schema accessor checks this
				' field to decide whether a build is still needed.
				BaseSchema = schema
				' Registers the same schema object with the provider under "TabFeriados", so
				' lookups through the provider find this column list.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabFeriados", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query over the shared schema. Going through Schema guarantees
		''' the schema is built before the query uses it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null column reads as 0, so a 0 here can mean either no year or a stored zero.
		''' AnoCivilHasValue tells the two apart.
		''' </summary>
		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether the nullable column holds a value. Setting False stores null. Setting
		''' True stores 0 only when the column is null and leaves an existing value alone, so a
		''' stored 7 stays 7. XmlIgnore keeps this flag out of XML output, which carries only the
		''' value attribute.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as False, the same as a stored False. FeriadoMunicipalHasValue
		''' separates the two cases.
		''' </summary>
		<XmlAttribute("FeriadoMunicipal")> _
		Public Property FeriadoMunicipal() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FeriadoMunicipal)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.FeriadoMunicipal, value)
			End Set
		End Property

		''' <summary>
		''' Follows the AnoCivilHasValue pattern with False as the fill value. True on a null column
		''' writes False, and True on a stored True keeps it True.
		''' </summary>
		<XmlIgnore()> _
		Public Property FeriadoMunicipalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.FeriadoMunicipal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FeriadoMunicipal)
				If Not value Then
					SetColumnValue(Columns.FeriadoMunicipal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FeriadoMunicipal, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer with no null handling, matching the non-nullable key column. It
		''' has no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_TabFeriado")> _
		Public Property Pk_TabFeriado() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TabFeriado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabFeriado, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as False, indistinguishable from a stored False without
		''' FeriadoFixoHasValue.
		''' </summary>
		<XmlAttribute("FeriadoFixo")> _
		Public Property FeriadoFixo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FeriadoFixo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.FeriadoFixo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column to null. Setting True fills False only if the column is
		''' currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property FeriadoFixoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.FeriadoFixo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FeriadoFixo)
				If Not value Then
					SetColumnValue(Columns.FeriadoFixo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FeriadoFixo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as the fixed fallback DateTime built in the getter. Comparing
		''' against that value cannot tell a missing date from a stored one, so check
		''' DataFeriadoHasValue.
		''' </summary>
		<XmlAttribute("DataFeriado")> _
		Public Property DataFeriado() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFeriado)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFeriado, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column writes the same fallback DateTime the getter returns, so
		''' DataFeriado reads the same before and after the call. Only the null state changes.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFeriadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFeriado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFeriado)
				If Not value Then
					SetColumnValue(Columns.DataFeriado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFeriado, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Has no HasValue companion. The value goes in and out of the column unchanged, with no
		''' fallback substitution.
		''' </summary>
		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as False. Use AnulaSabHasValue to know whether False was actually
		''' stored.
		''' </summary>
		<XmlAttribute("AnulaSab")> _
		Public Property AnulaSab() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AnulaSab)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AnulaSab, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null. True writes False only when the column is null and
		''' keeps any stored value.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnulaSabHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AnulaSab) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AnulaSab)
				If Not value Then
					SetColumnValue(Columns.AnulaSab, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnulaSab, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as False. Use AnulaDomHasValue to know whether False was actually
		''' stored.
		''' </summary>
		<XmlAttribute("AnulaDom")> _
		Public Property AnulaDom() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AnulaDom)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AnulaDom, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null. True writes False only when the column is null and
		''' keeps any stored value.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnulaDomHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AnulaDom) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AnulaDom)
				If Not value Then
					SetColumnValue(Columns.AnulaDom, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnulaDom, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as False. Use FeriadoNacionalHasValue to know whether False was
		''' actually stored.
		''' </summary>
		<XmlAttribute("FeriadoNacional")> _
		Public Property FeriadoNacional() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FeriadoNacional)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.FeriadoNacional, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null. True writes False only when the column is null and
		''' keeps any stored value.
		''' </summary>
		<XmlIgnore()> _
		Public Property FeriadoNacionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.FeriadoNacional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FeriadoNacional)
				If Not value Then
					SetColumnValue(Columns.FeriadoNacional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FeriadoNacional, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 works because AnoCivil is the first column added in GetTableSchema. If the adds
		''' are reordered there, these positional accessors return the wrong columns unless they are
		''' renumbered to match.
		''' </summary>
		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property FeriadoMunicipalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' The key sits at index 2 because it is the third column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_TabFeriadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property FeriadoFixoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataFeriadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property AnulaSabColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property AnulaDomColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is the last of the nine columns added.
		''' </summary>
		Public Shared ReadOnly Property FeriadoNacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names as strings, used by the properties with GetColumnValue and SetColumnValue,
		''' and usable with LoadByParam. Each must equal the ColumnName set in GetTableSchema. For
		''' example, Pk_TabFeriado holds "PK_TabFeriado" with the table's capitalization, not the
		''' property's.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared FeriadoMunicipal As String = "FeriadoMunicipal"
			Public Shared Pk_TabFeriado As String = "PK_TabFeriado"
			Public Shared FeriadoFixo As String = "FeriadoFixo"
			Public Shared DataFeriado As String = "DataFeriado"
			Public Shared Descricao As String = "Descricao"
			Public Shared AnulaSab As String = "AnulaSab"
			Public Shared AnulaDom As String = "AnulaDom"
			Public Shared FeriadoNacional As String = "FeriadoNacional"
		End Structure
#End Region
	End Class
End Namespace
