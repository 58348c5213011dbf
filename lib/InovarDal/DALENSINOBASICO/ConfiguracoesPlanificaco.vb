Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ConfiguracoesPlanificacoes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracoesPlanificaco
		Inherits ActiveRecord(Of ConfiguracoesPlanificaco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Marks the record new after the schema and defaults are in place. The key and column
		''' constructors load a row instead of doing this.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults entirely. Defaults come only from ForceDefaults, and only when
		''' useDatabaseDefaults is True.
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
		''' Defaults are applied before LoadByKey, and MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a Columns string as columnName so the name matches the schema's database spelling,
		''' such as "FK_NivelDeEnsino".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared members work before any instance exists.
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
		''' Runs only while IsSchemaInitialized is false. The Add order below fixes the indexes 0 to
		''' 2 used by the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ConfiguracoesPlanificacoes", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment primary key, the only non-nullable column in this table.
				Dim colvarPk_ConfiguracoesPlanificacoes As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracoesPlanificacoes.ColumnName = "PK_ConfiguracoesPlanificacoes"
				colvarPk_ConfiguracoesPlanificacoes.DataType = DbType.Int32
				colvarPk_ConfiguracoesPlanificacoes.MaxLength = 0
				colvarPk_ConfiguracoesPlanificacoes.AutoIncrement = True
				colvarPk_ConfiguracoesPlanificacoes.IsNullable = False
				colvarPk_ConfiguracoesPlanificacoes.IsPrimaryKey = True
				colvarPk_ConfiguracoesPlanificacoes.IsForeignKey = False
				colvarPk_ConfiguracoesPlanificacoes.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfiguracoesPlanificacoes)

				' Nullable, so the property below reads a null as 0 and exposes
				' Fk_NivelDeEnsinoHasValue to tell the two apart.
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

				Dim colvarPlanificaPorDiaETempo As New TableSchema.TableColumn(schema)
				colvarPlanificaPorDiaETempo.ColumnName = "PlanificaPorDiaETempo"
				colvarPlanificaPorDiaETempo.DataType = DbType.Boolean
				colvarPlanificaPorDiaETempo.MaxLength = 0
				colvarPlanificaPorDiaETempo.AutoIncrement = False
				colvarPlanificaPorDiaETempo.IsNullable = True
				colvarPlanificaPorDiaETempo.IsPrimaryKey = False
				colvarPlanificaPorDiaETempo.IsForeignKey = False
				colvarPlanificaPorDiaETempo.IsReadOnly = False
				schema.Columns.Add(colvarPlanificaPorDiaETempo)

				' Stores and registers the schema under the same table name and provider used when
				' it was created.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ConfiguracoesPlanificacoes", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema so the table description exists before the query is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer read, with no null mapping, since the key column is declared not nullable.
		''' </summary>
		<XmlAttribute("Pk_ConfiguracoesPlanificacoes")> _
		Public Property Pk_ConfiguracoesPlanificacoes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracoesPlanificacoes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ConfiguracoesPlanificacoes, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as 0, so check Fk_NivelDeEnsinoHasValue before trusting a 0.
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
		''' False writes null. True writes 0 only when the column is currently null, for example
		''' null becomes 0 while 3 stays 3.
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
		''' A null reads as False, so False alone does not show whether a value is stored.
		''' </summary>
		<XmlAttribute("PlanificaPorDiaETempo")> _
		Public Property PlanificaPorDiaETempo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PlanificaPorDiaETempo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PlanificaPorDiaETempo, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column stores False, which makes the column non-null without turning the
		''' flag on.
		''' </summary>
		<XmlIgnore()> _
		Public Property PlanificaPorDiaETempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PlanificaPorDiaETempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PlanificaPorDiaETempo)
				If Not value Then
					SetColumnValue(Columns.PlanificaPorDiaETempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PlanificaPorDiaETempo, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the key column being added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracoesPlanificacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelDeEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Position 2 is the last of the three columns; reordering the Add calls would break these
		''' lookups.
		''' </summary>
		Public Shared ReadOnly Property PlanificaPorDiaETempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names for GetColumnValue, SetColumnValue and LoadByParam. They must
		''' match the ColumnName strings in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required because a VB Structure needs an instance member; all the names are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ConfiguracoesPlanificacoes As String = "PK_ConfiguracoesPlanificacoes"
			Public Shared Fk_NivelDeEnsino As String = "FK_NivelDeEnsino"
			Public Shared PlanificaPorDiaETempo As String = "PlanificaPorDiaETempo"
		End Structure
#End Region
	End Class
End Namespace
