Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FaltasApagadas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FaltasApagada
		Inherits ActiveRecord(Of FaltasApagada)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a new record, applying the schema, then SetDefaults, then MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is not called here. With True, ForceDefaults is applied; with False, every
		''' column starts unset.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row matching keyID on PK_FaltasApagada. The schema and defaults are prepared
		''' first so that the load has a column list.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column. Names from Columns, such as Columns.IDFalta, match the database
		''' spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Thin wrapper so every constructor and the Schema getter share one entry into
		''' GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the shared table definition and builds it on first access, so static queries
		''' work without an instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Guarded so the eight-column definition is built and registered with
			' "SubSonicProviderPessoal" only while IsSchemaInitialized is false.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FaltasApagadas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column positions follow this Add order, so FK_Funcionario is index 0, DataFalta
				' is 1, FK_FaltaFuncionario is 2, FK_ExpEnvioMunicipio is 3, DataApagada is 4,
				' Funcionario is 5, IDFalta is 6 and PK_FaltasApagada is 7. The typed column
				' properties hard-code these indexes.
				Dim colvarFk_Funcionario As New TableSchema.TableColumn(schema)
				colvarFk_Funcionario.ColumnName = "FK_Funcionario"
				colvarFk_Funcionario.DataType = DbType.Int32
				colvarFk_Funcionario.MaxLength = 0
				colvarFk_Funcionario.AutoIncrement = False
				colvarFk_Funcionario.IsNullable = True
				colvarFk_Funcionario.IsPrimaryKey = False
				colvarFk_Funcionario.IsForeignKey = False
				colvarFk_Funcionario.IsReadOnly = False
				schema.Columns.Add(colvarFk_Funcionario)

				Dim colvarDataFalta As New TableSchema.TableColumn(schema)
				colvarDataFalta.ColumnName = "DataFalta"
				colvarDataFalta.DataType = DbType.DateTime
				colvarDataFalta.MaxLength = 0
				colvarDataFalta.AutoIncrement = False
				colvarDataFalta.IsNullable = True
				colvarDataFalta.IsPrimaryKey = False
				colvarDataFalta.IsForeignKey = False
				colvarDataFalta.IsReadOnly = False
				schema.Columns.Add(colvarDataFalta)

				Dim colvarFk_FaltaFuncionario As New TableSchema.TableColumn(schema)
				colvarFk_FaltaFuncionario.ColumnName = "FK_FaltaFuncionario"
				colvarFk_FaltaFuncionario.DataType = DbType.Int32
				colvarFk_FaltaFuncionario.MaxLength = 0
				colvarFk_FaltaFuncionario.AutoIncrement = False
				colvarFk_FaltaFuncionario.IsNullable = True
				colvarFk_FaltaFuncionario.IsPrimaryKey = False
				colvarFk_FaltaFuncionario.IsForeignKey = False
				colvarFk_FaltaFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarFk_FaltaFuncionario)

				Dim colvarFk_ExpEnvioMunicipio As New TableSchema.TableColumn(schema)
				colvarFk_ExpEnvioMunicipio.ColumnName = "FK_ExpEnvioMunicipio"
				colvarFk_ExpEnvioMunicipio.DataType = DbType.Int32
				colvarFk_ExpEnvioMunicipio.MaxLength = 0
				colvarFk_ExpEnvioMunicipio.AutoIncrement = False
				colvarFk_ExpEnvioMunicipio.IsNullable = True
				colvarFk_ExpEnvioMunicipio.IsPrimaryKey = False
				colvarFk_ExpEnvioMunicipio.IsForeignKey = False
				colvarFk_ExpEnvioMunicipio.IsReadOnly = False
				schema.Columns.Add(colvarFk_ExpEnvioMunicipio)

				Dim colvarDataApagada As New TableSchema.TableColumn(schema)
				colvarDataApagada.ColumnName = "DataApagada"
				colvarDataApagada.DataType = DbType.DateTime
				colvarDataApagada.MaxLength = 0
				colvarDataApagada.AutoIncrement = False
				colvarDataApagada.IsNullable = True
				colvarDataApagada.IsPrimaryKey = False
				colvarDataApagada.IsForeignKey = False
				colvarDataApagada.IsReadOnly = False
				schema.Columns.Add(colvarDataApagada)

				Dim colvarFuncionario As New TableSchema.TableColumn(schema)
				colvarFuncionario.ColumnName = "Funcionario"
				colvarFuncionario.DataType = DbType.String
				colvarFuncionario.MaxLength = 0
				colvarFuncionario.AutoIncrement = False
				colvarFuncionario.IsNullable = True
				colvarFuncionario.IsPrimaryKey = False
				colvarFuncionario.IsForeignKey = False
				colvarFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarFuncionario)

				Dim colvarIDFalta As New TableSchema.TableColumn(schema)
				colvarIDFalta.ColumnName = "IDFalta"
				colvarIDFalta.DataType = DbType.Int32
				colvarIDFalta.MaxLength = 0
				colvarIDFalta.AutoIncrement = False
				colvarIDFalta.IsNullable = True
				colvarIDFalta.IsPrimaryKey = False
				colvarIDFalta.IsForeignKey = False
				colvarIDFalta.IsReadOnly = False
				schema.Columns.Add(colvarIDFalta)

				' The key is added last, at index 7. It is the only column in this table that is
				' non-nullable and auto-incremented; every other column is nullable.
				Dim colvarPk_FaltasApagada As New TableSchema.TableColumn(schema)
				colvarPk_FaltasApagada.ColumnName = "PK_FaltasApagada"
				colvarPk_FaltasApagada.DataType = DbType.Int32
				colvarPk_FaltasApagada.MaxLength = 0
				colvarPk_FaltasApagada.AutoIncrement = True
				colvarPk_FaltasApagada.IsNullable = False
				colvarPk_FaltasApagada.IsPrimaryKey = True
				colvarPk_FaltasApagada.IsForeignKey = False
				colvarPk_FaltasApagada.IsReadOnly = False
				schema.Columns.Add(colvarPk_FaltasApagada)

				' Once BaseSchema is set, the Schema getter returns it without calling SetSQLProps
				' again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FaltasApagadas", schema)
			End If
		End Sub

		''' <summary>
		''' Routes through Schema, so the table definition exists before the query is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Funcionario")> _
		Public Property Fk_Funcionario() As Integer
			Get
				' A NULL FK_Funcionario reads as 0, so 0 does not prove a stored value.
				' Fk_FuncionarioHasValue tells NULL apart from 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Funcionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Funcionario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FuncionarioHasValue() As Boolean
			Get
				' XmlIgnore keeps these HasValue helpers out of the serialized attributes; only
				' the value properties are written.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Funcionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets the column to NULL. True stores 0 only when the column is NULL. For
				' example, a stored 42 is left as 42 when this is set to True, and becomes NULL
				' when it is set to False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Funcionario)
				If Not value Then
					SetColumnValue(Columns.Fk_Funcionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Funcionario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataFalta")> _
		Public Property DataFalta() As DateTime
			Get
				' A NULL date reads as 1 January 1900 rather than throwing or returning
				' DateTime.MinValue. A genuine stored date of 1900-01-01 therefore looks the same
				' as NULL here; DataFaltaHasValue separates the two cases.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL column stores 1 January 1900, the same value the getter
				' returns for NULL. After this, the getter's result does not change, but
				' DataFaltaHasValue now reads True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If Not value Then
					SetColumnValue(Columns.DataFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFalta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_FaltaFuncionario")> _
		Public Property Fk_FaltaFuncionario() As Integer
			Get
				' NULL maps to 0, as with Fk_Funcionario. Use Fk_FaltaFuncionarioHasValue to
				' detect an unset link.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FaltaFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FaltaFuncionario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FaltaFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FaltaFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False nulls the column. True fills in 0 only if it is NULL, leaving any existing
				' number untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FaltaFuncionario)
				If Not value Then
					SetColumnValue(Columns.Fk_FaltaFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FaltaFuncionario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ExpEnvioMunicipio")> _
		Public Property Fk_ExpEnvioMunicipio() As Integer
			Get
				' Returns 0 for NULL. Fk_ExpEnvioMunicipioHasValue reports whether a value is
				' actually stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ExpEnvioMunicipio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ExpEnvioMunicipio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ExpEnvioMunicipioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ExpEnvioMunicipio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True seeds 0 only when the column is currently
				' NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ExpEnvioMunicipio)
				If Not value Then
					SetColumnValue(Columns.Fk_ExpEnvioMunicipio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ExpEnvioMunicipio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataApagada")> _
		Public Property DataApagada() As DateTime
			Get
				' Uses the same 1 January 1900 fallback as DataFalta, so a NULL DataApagada and a
				' stored 1900-01-01 read alike.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataApagada)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataApagada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataApagadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataApagada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 1 January 1900 only if the column is NULL,
				' keeping any real date already stored.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataApagada)
				If Not value Then
					SetColumnValue(Columns.DataApagada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataApagada, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Funcionario")> _
		Public Property Funcionario() As String
			Get
				' Being a reference type, a string needs no Nullable wrapper, so a NULL column
				' comes back as Nothing and no HasValue companion exists.
				Return GetColumnValue(Of String)(Columns.Funcionario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Funcionario, value)
			End Set
		End Property

		<XmlAttribute("IDFalta")> _
		Public Property IDFalta() As Integer
			Get
				' NULL reads as 0. IDFaltaHasValue distinguishes an unset IDFalta from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False makes IDFalta NULL. True stores 0 only if it was NULL, so an existing id
				' is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDFalta)
				If Not value Then
					SetColumnValue(Columns.IDFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_FaltasApagada")> _
		Public Property Pk_FaltasApagada() As Integer
			Get
				' No null mapping is needed because the schema declares this key non-nullable and
				' auto-incremented.
				Return GetColumnValue(Of Integer)(Columns.Pk_FaltasApagada)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FaltasApagada, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 holds FK_Funcionario because it is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_FuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FaltaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ExpEnvioMunicipioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataApagadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property FuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property IDFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 holds the key because it is added last. Adding a column before it in
		''' GetTableSchema would shift this index.
		''' </summary>
		Public Shared ReadOnly Property Pk_FaltasApagadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used by every property accessor. Each value must equal the
		''' ColumnName set in GetTableSchema; for example, property Fk_Funcionario maps to
		''' "FK_Funcionario" and Pk_FaltasApagada maps to "PK_FaltasApagada".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Funcionario As String = "FK_Funcionario"
			Public Shared DataFalta As String = "DataFalta"
			Public Shared Fk_FaltaFuncionario As String = "FK_FaltaFuncionario"
			Public Shared Fk_ExpEnvioMunicipio As String = "FK_ExpEnvioMunicipio"
			Public Shared DataApagada As String = "DataApagada"
			Public Shared Funcionario As String = "Funcionario"
			Public Shared IDFalta As String = "IDFalta"
			Public Shared Pk_FaltasApagada As String = "PK_FaltasApagada"
		End Structure
#End Region
	End Class
End Namespace
