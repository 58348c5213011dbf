Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_RegistoDirectorTurma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RegistoDirectorTurma
		Inherits ActiveRecord(Of RegistoDirectorTurma)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, the database defaults are forced onto the columns. With False, neither
		''' ForceDefaults nor SetDefaults runs, so the record starts with no defaults applied at
		''' all, unlike the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' This is a separate step so that the blank constructor and both loading constructors
		''' apply the same defaults, after the schema exists and before any load.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_RegistoDirectorTurma equals keyID. MarkNew is not called here, so
		''' whether the record counts as new or existing is left to the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName should be one of the strings in Columns, for
		''' example Columns.Fk_Matricula, which is "FK_Matricula", not the property spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, and so does the Schema property when BaseSchema is
		''' empty. Columns therefore have definitions before SetDefaults, LoadByKey or any property
		''' accessor touches them.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use when BaseSchema is still Nothing. CreateQuery and the
		''' typed column accessors are shared and need no instance, so this is the path that
		''' prepares the schema for them.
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
		''' Describes D_RegistoDirectorTurma (schema dbo) for the SubSonicProviderIdentificacao
		''' provider, guarded by IsSchemaInitialized. The order of the Add calls fixes the indexes 0
		''' to 6 used by the typed column accessors, so inserting or reordering a column here means
		''' renumbering those accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_RegistoDirectorTurma", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RegistoDirectorTurma As New TableSchema.TableColumn(schema)
				colvarPk_RegistoDirectorTurma.ColumnName = "PK_RegistoDirectorTurma"
				colvarPk_RegistoDirectorTurma.DataType = DbType.Int32
				colvarPk_RegistoDirectorTurma.MaxLength = 0
				' The database fills the key on insert. It is the only non-nullable column; the
				' six others all allow nulls.
				colvarPk_RegistoDirectorTurma.AutoIncrement = True
				colvarPk_RegistoDirectorTurma.IsNullable = False
				colvarPk_RegistoDirectorTurma.IsPrimaryKey = True
				colvarPk_RegistoDirectorTurma.IsForeignKey = False
				colvarPk_RegistoDirectorTurma.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegistoDirectorTurma)

				Dim colvarAppItem As New TableSchema.TableColumn(schema)
				colvarAppItem.ColumnName = "AppItem"
				colvarAppItem.DataType = DbType.String
				colvarAppItem.MaxLength = 0
				colvarAppItem.AutoIncrement = False
				colvarAppItem.IsNullable = True
				colvarAppItem.IsPrimaryKey = False
				colvarAppItem.IsForeignKey = False
				colvarAppItem.IsReadOnly = False
				schema.Columns.Add(colvarAppItem)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarDestinatarios As New TableSchema.TableColumn(schema)
				colvarDestinatarios.ColumnName = "Destinatarios"
				colvarDestinatarios.DataType = DbType.String
				colvarDestinatarios.MaxLength = 0
				colvarDestinatarios.AutoIncrement = False
				colvarDestinatarios.IsNullable = True
				colvarDestinatarios.IsPrimaryKey = False
				colvarDestinatarios.IsForeignKey = False
				colvarDestinatarios.IsReadOnly = False
				schema.Columns.Add(colvarDestinatarios)

				' FK_Matricula is linked to D_Matricula through ForeignKeyTableName;
				' FK_TipoRegisto below is linked to D_TipoRegisto the same way. Both allow nulls.
				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = True
				colvarFk_Matricula.IsReadOnly = False
				colvarFk_Matricula.ForeignKeyTableName = "D_Matricula"
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_TipoRegisto As New TableSchema.TableColumn(schema)
				colvarFk_TipoRegisto.ColumnName = "FK_TipoRegisto"
				colvarFk_TipoRegisto.DataType = DbType.Int32
				colvarFk_TipoRegisto.MaxLength = 0
				colvarFk_TipoRegisto.AutoIncrement = False
				colvarFk_TipoRegisto.IsNullable = True
				colvarFk_TipoRegisto.IsPrimaryKey = False
				colvarFk_TipoRegisto.IsForeignKey = True
				colvarFk_TipoRegisto.IsReadOnly = False
				colvarFk_TipoRegisto.ForeignKeyTableName = "D_TipoRegisto"
				schema.Columns.Add(colvarFk_TipoRegisto)

				Dim colvarRegisto As New TableSchema.TableColumn(schema)
				colvarRegisto.ColumnName = "Registo"
				colvarRegisto.DataType = DbType.String
				colvarRegisto.MaxLength = 0
				colvarRegisto.AutoIncrement = False
				colvarRegisto.IsNullable = True
				colvarRegisto.IsPrimaryKey = False
				colvarRegisto.IsForeignKey = False
				colvarRegisto.IsReadOnly = False
				schema.Columns.Add(colvarRegisto)

				' Publishes the finished schema as the class's BaseSchema and registers it with
				' the provider under the table name, so lookups of D_RegistoDirectorTurma on that
				' provider get this same column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_RegistoDirectorTurma", schema)
			End If
		End Sub

		''' <summary>
		''' Any query built here targets this table through Schema, so it works even if no record
		''' has been constructed yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RegistoDirectorTurma")> _
		Public Property Pk_RegistoDirectorTurma() As Integer
			Get
				' Read as a plain Integer with no null handling, because the key column is
				' declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_RegistoDirectorTurma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegistoDirectorTurma, value)
			End Set
		End Property

		<XmlAttribute("AppItem")> _
		Public Property AppItem() As String
			Get
				Return GetColumnValue(Of String)(Columns.AppItem)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AppItem, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null Data is returned as 1 January 1900 instead of Nothing, so a stored
				' 1900-01-01 and a null look the same here; DataHasValue tells them apart. Because
				' XML serialization reads this getter, a null date is written out as that 1900
				' value.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of the XML, so only the Data value, with its 1900
		''' substitute, is serialized.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True fills in 1 January 1900 only when the
				' column is null, so a date already stored is kept. Example: on a null column,
				' True makes Data read 1900-01-01 and DataHasValue read True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Destinatarios")> _
		Public Property Destinatarios() As String
			Get
				Return GetColumnValue(Of String)(Columns.Destinatarios)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Destinatarios, value)
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' A null FK_Matricula reads as 0, so a missing link and key 0 look alike. Check
				' Fk_MatriculaHasValue before treating 0 as a real reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True stores 0 only if the column is currently null, so an
				' existing key survives; the getter then still reads 0, but the HasValue flag
				' becomes True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoRegisto")> _
		Public Property Fk_TipoRegisto() As Integer
			Get
				' Same mapping as Fk_Matricula: null FK_TipoRegisto reads as 0, and
				' Fk_TipoRegistoHasValue below distinguishes the two.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoRegisto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoRegisto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoRegistoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoRegisto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoRegisto)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoRegisto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoRegisto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Registo")> _
		Public Property Registo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Registo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Registo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. Each accessor in this region
		''' depends on that Add order, for example RegistoColumn uses index 6, the seventh Add.
		''' </summary>
		Public Shared ReadOnly Property Pk_RegistoDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AppItemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DestinatariosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoRegistoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names that every property passes to GetColumnValue and SetColumnValue.
		''' Each string must equal a ColumnName set in GetTableSchema, keeping the database spelling
		''' "PK_" and "FK_" even where the property says "Pk_" or "Fk_".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_RegistoDirectorTurma As String = "PK_RegistoDirectorTurma"
			Public Shared AppItem As String = "AppItem"
			Public Shared Data As String = "Data"
			Public Shared Destinatarios As String = "Destinatarios"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_TipoRegisto As String = "FK_TipoRegisto"
			Public Shared Registo As String = "Registo"
		End Structure
#End Region
	End Class
End Namespace
