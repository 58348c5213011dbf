Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ConfiguracoesMetas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracoesMeta
		Inherits ActiveRecord(Of ConfiguracoesMeta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new M_ConfiguracoesMetas record. The schema is built before SetDefaults, and
		''' MarkNew makes a save insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is not called on this path. ForceDefaults runs only when useDatabaseDefaults
		''' is True.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Lets three constructors apply defaults through a single call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row with this primary key. The record is not marked new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by the given column and value. The column name should be one of the Columns
		''' constants.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Delegates to GetTableSchema, which returns at once after the first build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily so that static members work before any instance exists.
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
		''' Builds and registers the schema once. The add order fixes the indexes: 0
		''' PK_CofiguracoesMetas, 1 AnoLectivo, 2 FK_NivelDeEnsino, 3 AvaliaPorMetas. The typed
		''' column properties rely on these numbers.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ConfiguracoesMetas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The column is named PK_CofiguracoesMetas, and that exact spelling is what the
				' Columns constant must match.
				Dim colvarPk_CofiguracoesMetas As New TableSchema.TableColumn(schema)
				colvarPk_CofiguracoesMetas.ColumnName = "PK_CofiguracoesMetas"
				colvarPk_CofiguracoesMetas.DataType = DbType.Int32
				colvarPk_CofiguracoesMetas.MaxLength = 0
				colvarPk_CofiguracoesMetas.AutoIncrement = True
				colvarPk_CofiguracoesMetas.IsNullable = False
				colvarPk_CofiguracoesMetas.IsPrimaryKey = True
				colvarPk_CofiguracoesMetas.IsForeignKey = False
				colvarPk_CofiguracoesMetas.IsReadOnly = False
				schema.Columns.Add(colvarPk_CofiguracoesMetas)

				' AnoLectivo and FK_NivelDeEnsino are nullable integers, read as 0 when null.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarFk_NivelDeEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelDeEnsino.ColumnName = "FK_NivelDeEnsino"
				colvarFk_NivelDeEnsino.DataType = DbType.Int32
				colvarFk_NivelDeEnsino.MaxLength = 0
				colvarFk_NivelDeEnsino.AutoIncrement = False
				colvarFk_NivelDeEnsino.IsNullable = True
				colvarFk_NivelDeEnsino.IsPrimaryKey = False
				colvarFk_NivelDeEnsino.IsForeignKey = False
				colvarFk_NivelDeEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelDeEnsino)

				' AvaliaPorMetas is a nullable boolean. Its property reads null as False, so the
				' HasValue companion is the only way to detect null.
				Dim colvarAvaliaPorMetas As New TableSchema.TableColumn(schema)
				colvarAvaliaPorMetas.ColumnName = "AvaliaPorMetas"
				colvarAvaliaPorMetas.DataType = DbType.Boolean
				colvarAvaliaPorMetas.MaxLength = 0
				colvarAvaliaPorMetas.AutoIncrement = False
				colvarAvaliaPorMetas.IsNullable = True
				colvarAvaliaPorMetas.IsPrimaryKey = False
				colvarAvaliaPorMetas.IsForeignKey = False
				colvarAvaliaPorMetas.IsReadOnly = False
				schema.Columns.Add(colvarAvaliaPorMetas)

				' After this assignment the Schema getter stops rebuilding. The provider receives
				' the schema under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ConfiguracoesMetas", schema)
			End If
		End Sub

		''' <summary>
		''' Each call gives a new Query object over this table.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer because its column is non-nullable.
		''' </summary>
		<XmlAttribute("Pk_CofiguracoesMetas")> _
		Public Property Pk_CofiguracoesMetas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CofiguracoesMetas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CofiguracoesMetas, value)
			End Set
		End Property

		''' <summary>
		''' A null AnoLectivo reads as 0. Check AnoLectivoHasValue to tell a missing year from a
		''' stored 0.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column to null. Setting True stores 0 only if it is null; an
		''' existing value such as 5 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. Assigning any integer makes the column non-null.
		''' </summary>
		<XmlAttribute("Fk_NivelDeEnsino")> _
		Public Property Fk_NivelDeEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelDeEnsino, value)
			End Set
		End Property

		''' <summary>
		''' Works like AnoLectivoHasValue: True fills 0 into a null column and leaves other values
		''' alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelDeEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelDeEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelDeEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False, so a missing flag and an explicit False give the same result here.
		''' </summary>
		<XmlAttribute("AvaliaPorMetas")> _
		Public Property AvaliaPorMetas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AvaliaPorMetas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AvaliaPorMetas, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False, not True. Afterwards AvaliaPorMetas still
		''' reads False, but this property reads True. Setting False clears the column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property AvaliaPorMetasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AvaliaPorMetas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AvaliaPorMetas)
				If Not value Then
					SetColumnValue(Columns.AvaliaPorMetas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AvaliaPorMetas, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 must match the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_CofiguracoesMetasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelDeEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is AvaliaPorMetas, the last column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property AvaliaPorMetasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys for GetColumnValue and SetColumnValue. They must match the ColumnName
		''' strings in GetTableSchema exactly, including the PK_ and FK_ prefixes.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_CofiguracoesMetas As String = "PK_CofiguracoesMetas"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_NivelDeEnsino As String = "FK_NivelDeEnsino"
			Public Shared AvaliaPorMetas As String = "AvaliaPorMetas"
		End Structure
#End Region
	End Class
End Namespace
