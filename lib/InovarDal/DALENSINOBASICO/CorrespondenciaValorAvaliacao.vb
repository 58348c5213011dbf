Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_CorrespondenciaValorAvaliacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CorrespondenciaValorAvaliacao
		Inherits ActiveRecord(Of CorrespondenciaValorAvaliacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Starts an unsaved row: the schema is set up, the class defaults are applied, and MarkNew
		''' flags the instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses SetDefaults. ForceDefaults is applied only when useDatabaseDefaults is True,
		''' and in either case the row ends up marked new.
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
		''' Populates the instance from the row with primary key keyID; it is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Populates the instance from the row matching one column value; columnName should come
		''' from the Columns structure, for example Columns.ValorInteiro.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Constructors call this before defaults or loading so the column definitions are already
		''' registered.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, which is what lets CreateQuery and the typed accessors be
		''' used without constructing a record.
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
		''' Runs its body once; after registration, IsSchemaInitialized turns the guard off and
		''' later calls are no-ops.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' This name and the one in AddSchema below must stay in step for the provider to
				' find the table.
				Dim schema As New TableSchema.Table("C_CorrespondenciaValorAvaliacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order equals accessor index: the key is 0,
				' FK_TabelaAvaliacaoQuantitativaQualitativa is 1 and ValorInteiro is 2.
				Dim colvarPk_CorrespondenciaValorAvaliacao As New TableSchema.TableColumn(schema)
				colvarPk_CorrespondenciaValorAvaliacao.ColumnName = "PK_CorrespondenciaValorAvaliacao"
				colvarPk_CorrespondenciaValorAvaliacao.DataType = DbType.Int32
				colvarPk_CorrespondenciaValorAvaliacao.MaxLength = 0
				colvarPk_CorrespondenciaValorAvaliacao.AutoIncrement = True
				colvarPk_CorrespondenciaValorAvaliacao.IsNullable = False
				colvarPk_CorrespondenciaValorAvaliacao.IsPrimaryKey = True
				colvarPk_CorrespondenciaValorAvaliacao.IsForeignKey = False
				colvarPk_CorrespondenciaValorAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_CorrespondenciaValorAvaliacao)

				' A nullable Int32 declared with IsForeignKey False, so no relationship is
				' described to the data layer here.
				Dim colvarFk_TabelaAvaliacaoQuantitativaQualitativa As New TableSchema.TableColumn(schema)
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.ColumnName = "FK_TabelaAvaliacaoQuantitativaQualitativa"
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.DataType = DbType.Int32
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.MaxLength = 0
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.AutoIncrement = False
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.IsNullable = True
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.IsPrimaryKey = False
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.IsForeignKey = False
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.IsReadOnly = False
				schema.Columns.Add(colvarFk_TabelaAvaliacaoQuantitativaQualitativa)

				' Unlike the other data column this one is Decimal, so its property and HasValue
				' pair work with Nullable(Of Decimal).
				Dim colvarValorInteiro As New TableSchema.TableColumn(schema)
				colvarValorInteiro.ColumnName = "ValorInteiro"
				colvarValorInteiro.DataType = DbType.Decimal
				colvarValorInteiro.MaxLength = 0
				colvarValorInteiro.AutoIncrement = False
				colvarValorInteiro.IsNullable = True
				colvarValorInteiro.IsPrimaryKey = False
				colvarValorInteiro.IsForeignKey = False
				colvarValorInteiro.IsReadOnly = False
				schema.Columns.Add(colvarValorInteiro)

				' Assigned before the provider registration so the Schema property returns this
				' description from now on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_CorrespondenciaValorAvaliacao", schema)
			End If
		End Sub

		''' <summary>
		''' Produces a query against this table, going through Schema so the description is built if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CorrespondenciaValorAvaliacao")> _
		Public Property Pk_CorrespondenciaValorAvaliacao() As Integer
			Get
				' Not nullable, so the key is read straight as an Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_CorrespondenciaValorAvaliacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CorrespondenciaValorAvaliacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_TabelaAvaliacaoQuantitativaQualitativa")> _
		Public Property Fk_TabelaAvaliacaoQuantitativaQualitativa() As Integer
			Get
				' A NULL column yields 0; consult
				' Fk_TabelaAvaliacaoQuantitativaQualitativaHasValue when 0 might be a real value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TabelaAvaliacaoQuantitativaQualitativaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only if the column is currently NULL, leaving
				' an existing value unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa)
				If Not value Then
					SetColumnValue(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorInteiro")> _
		Public Property ValorInteiro() As Decimal
			Get
				' Reads as Decimal; NULL is returned as 0, so 0 and NULL are indistinguishable
				' here. For example, a stored 12.5 comes back as 12.5 and NULL comes back as 0.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorInteiro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorInteiro, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorInteiroHasValue() As Boolean
			Get
				' True whenever a Decimal is stored, including 0.
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorInteiro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing sets NULL. Setting True fills 0 only on NULL, so a stored 12.5 stays
				' 12.5.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorInteiro)
				If Not value Then
					SetColumnValue(Columns.ValorInteiro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorInteiro, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CorrespondenciaValorAvaliacaoColumn() As TableSchema.TableColumn
			Get
				' Relies on the key being added first in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TabelaAvaliacaoQuantitativaQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ValorInteiroColumn() As TableSchema.TableColumn
			Get
				' Index 2 is ValorInteiro because it is the third column added.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings used by the property accessors; each must equal the
		''' ColumnName in GetTableSchema, including the "PK_" and "FK_" casing.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic Structure needs at least one instance member; it
			''' holds no data.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CorrespondenciaValorAvaliacao As String = "PK_CorrespondenciaValorAvaliacao"
			Public Shared Fk_TabelaAvaliacaoQuantitativaQualitativa As String = "FK_TabelaAvaliacaoQuantitativaQualitativa"
			Public Shared ValorInteiro As String = "ValorInteiro"
		End Structure
#End Region
	End Class
End Namespace
