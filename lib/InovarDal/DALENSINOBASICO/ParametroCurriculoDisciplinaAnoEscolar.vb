Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_ParametroCurriculoDisciplinaAnoEscolar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ParametroCurriculoDisciplinaAnoEscolar
		Inherits ActiveRecord(Of ParametroCurriculoDisciplinaAnoEscolar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first because defaults and column access
		''' depend on it. SetDefaults is applied through InitSetDefaults, then MarkNew makes a later
		''' save insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Never calls SetDefaults. Passing False leaves every column without a default; passing
		''' True applies ForceDefaults. The record is marked new in both cases.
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
		''' Loads an existing row by primary key. MarkNew is not called, so the instance is treated
		''' as a stored row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by the named column and value; use the Columns constants so the column spelling
		''' matches the table.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by every constructor and by Schema. The IsSchemaInitialized test in
		''' GetTableSchema makes calls after the first do nothing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is Nothing. This lets shared members
		''' be used before any record is constructed.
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
		''' Defines dbo.C_ParametroCurriculoDisciplinaAnoEscolar on the SubSonicProviderEnsinoBasico
		''' provider. The typed column properties read columns by position 0 to 4, so the Add order
		''' here must stay in step with them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_ParametroCurriculoDisciplinaAnoEscolar", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ParametroCurriculoDisciplinaAnoEscolar As New TableSchema.TableColumn(schema)
				colvarPk_ParametroCurriculoDisciplinaAnoEscolar.ColumnName = "PK_ParametroCurriculoDisciplinaAnoEscolar"
				colvarPk_ParametroCurriculoDisciplinaAnoEscolar.DataType = DbType.Int32
				colvarPk_ParametroCurriculoDisciplinaAnoEscolar.MaxLength = 0
				colvarPk_ParametroCurriculoDisciplinaAnoEscolar.AutoIncrement = True
				colvarPk_ParametroCurriculoDisciplinaAnoEscolar.IsNullable = False
				colvarPk_ParametroCurriculoDisciplinaAnoEscolar.IsPrimaryKey = True
				colvarPk_ParametroCurriculoDisciplinaAnoEscolar.IsForeignKey = False
				colvarPk_ParametroCurriculoDisciplinaAnoEscolar.IsReadOnly = False
				schema.Columns.Add(colvarPk_ParametroCurriculoDisciplinaAnoEscolar)

				Dim colvarDisponivel As New TableSchema.TableColumn(schema)
				colvarDisponivel.ColumnName = "Disponivel"
				' Disponivel is a nullable bit column, so each record is true, false or unset.
				colvarDisponivel.DataType = DbType.Boolean
				colvarDisponivel.MaxLength = 0
				colvarDisponivel.AutoIncrement = False
				colvarDisponivel.IsNullable = True
				colvarDisponivel.IsPrimaryKey = False
				colvarDisponivel.IsForeignKey = False
				colvarDisponivel.IsReadOnly = False
				schema.Columns.Add(colvarDisponivel)

				Dim colvarFk_AnoEscolar As New TableSchema.TableColumn(schema)
				colvarFk_AnoEscolar.ColumnName = "FK_AnoEscolar"
				colvarFk_AnoEscolar.DataType = DbType.Int32
				colvarFk_AnoEscolar.MaxLength = 0
				colvarFk_AnoEscolar.AutoIncrement = False
				colvarFk_AnoEscolar.IsNullable = True
				colvarFk_AnoEscolar.IsPrimaryKey = False
				colvarFk_AnoEscolar.IsForeignKey = False
				colvarFk_AnoEscolar.IsReadOnly = False
				schema.Columns.Add(colvarFk_AnoEscolar)

				Dim colvarFk_Parametro As New TableSchema.TableColumn(schema)
				colvarFk_Parametro.ColumnName = "FK_Parametro"
				colvarFk_Parametro.DataType = DbType.Int32
				colvarFk_Parametro.MaxLength = 0
				colvarFk_Parametro.AutoIncrement = False
				colvarFk_Parametro.IsNullable = True
				colvarFk_Parametro.IsPrimaryKey = False
				colvarFk_Parametro.IsForeignKey = False
				colvarFk_Parametro.IsReadOnly = False
				schema.Columns.Add(colvarFk_Parametro)

				Dim colvarAppItem As New TableSchema.TableColumn(schema)
				colvarAppItem.ColumnName = "AppItem"
				colvarAppItem.DataType = DbType.Int32
				colvarAppItem.MaxLength = 0
				colvarAppItem.AutoIncrement = False
				colvarAppItem.IsNullable = True
				colvarAppItem.IsPrimaryKey = False
				colvarAppItem.IsForeignKey = False
				colvarAppItem.IsReadOnly = False
				schema.Columns.Add(colvarAppItem)

				' Stored in BaseSchema for the Schema property, then registered with the provider
				' under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_ParametroCurriculoDisciplinaAnoEscolar", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema builds the schema if needed, so a query can be created without first
		''' constructing a record.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ParametroCurriculoDisciplinaAnoEscolar")> _
		Public Property Pk_ParametroCurriculoDisciplinaAnoEscolar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ParametroCurriculoDisciplinaAnoEscolar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ParametroCurriculoDisciplinaAnoEscolar, value)
			End Set
		End Property

		''' <summary>
		''' A NULL Disponivel reads as False, the same as a stored False. Only DisponivelHasValue
		''' separates them: NULL gives False with HasValue False, while a stored False gives False
		''' with HasValue True.
		''' </summary>
		<XmlAttribute("Disponivel")> _
		Public Property Disponivel() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Disponivel)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Disponivel, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML. Setting True on a NULL column stores False, so the getter still reads
		''' False but the column is no longer NULL. An existing True is left as it is. Setting False
		''' stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DisponivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Disponivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Disponivel)
				If Not value Then
					SetColumnValue(Columns.Disponivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Disponivel, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is returned as 0; Fk_AnoEscolarHasValue tells an unset value from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_AnoEscolar")> _
		Public Property Fk_AnoEscolar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoEscolar, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True writes 0 only when the column is NULL, so an existing value is
		''' kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoEscolarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoEscolar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoEscolar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads 0 for NULL, like the other nullable integers; check Fk_ParametroHasValue before
		''' treating 0 as a real value.
		''' </summary>
		<XmlAttribute("Fk_Parametro")> _
		Public Property Fk_Parametro() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Parametro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Parametro, value)
			End Set
		End Property

		''' <summary>
		''' Clears to NULL on False; on True initialises only a NULL column to 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ParametroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Parametro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Parametro)
				If Not value Then
					SetColumnValue(Columns.Fk_Parametro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Parametro, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' AppItem maps NULL to 0; AppItemHasValue distinguishes the two.
		''' </summary>
		<XmlAttribute("AppItem")> _
		Public Property AppItem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AppItem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AppItemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem)
				If Not value Then
					SetColumnValue(Columns.AppItem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AppItem, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed accessors index Schema.Columns in Add order, so position 0 is the primary key and
		''' position 4 is AppItem.
		''' </summary>
		Public Shared ReadOnly Property Pk_ParametroCurriculoDisciplinaAnoEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DisponivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' AppItem is the last column added. A new column appended in GetTableSchema would sit at
		''' index 5.
		''' </summary>
		Public Shared ReadOnly Property AppItemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Exact database column names for the properties and for queries. Note the upper-case PK_
		''' and FK_ prefixes, which differ from the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This is the single instance member that Visual Basic requires in a structure; all
			''' the names are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ParametroCurriculoDisciplinaAnoEscolar As String = "PK_ParametroCurriculoDisciplinaAnoEscolar"
			Public Shared Disponivel As String = "Disponivel"
			Public Shared Fk_AnoEscolar As String = "FK_AnoEscolar"
			Public Shared Fk_Parametro As String = "FK_Parametro"
			Public Shared AppItem As String = "AppItem"
		End Structure
#End Region
	End Class
End Namespace
