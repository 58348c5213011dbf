Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_PermicoesActividadesDias table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PermicoesActividadesDia
		Inherits ActiveRecord(Of PermicoesActividadesDia)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new record: the schema is built, SetDefaults runs, and MarkNew makes saving
		''' insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips every default step. Passing True uses ForceDefaults in place of
		''' SetDefaults.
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
		''' Loads by primary key after defaults are applied. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column, for example Columns.Fk_Escola with an Integer value.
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
		''' Lazy schema accessor; it builds the schema when BaseSchema is still Nothing.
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
			If Not IsSchemaInitialized Then
				' The table name is plural, M_PermicoesActividadesDias, while the class name is
				' singular. Both this line and the registration below use the table name.
				Dim schema As New TableSchema.Table("M_PermicoesActividadesDias", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Three columns are added in order. Index 0 is this auto-increment key, index 1 is
				' FK_Escola and index 2 is TemActividadesAoSabado.
				Dim colvarPk_PermicoesActividadesDias As New TableSchema.TableColumn(schema)
				colvarPk_PermicoesActividadesDias.ColumnName = "PK_PermicoesActividadesDias"
				colvarPk_PermicoesActividadesDias.DataType = DbType.Int32
				colvarPk_PermicoesActividadesDias.MaxLength = 0
				colvarPk_PermicoesActividadesDias.AutoIncrement = True
				colvarPk_PermicoesActividadesDias.IsNullable = False
				colvarPk_PermicoesActividadesDias.IsPrimaryKey = True
				colvarPk_PermicoesActividadesDias.IsForeignKey = False
				colvarPk_PermicoesActividadesDias.IsReadOnly = False
				schema.Columns.Add(colvarPk_PermicoesActividadesDias)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				' This is the only Boolean column, and it is nullable like FK_Escola.
				Dim colvarTemActividadesAoSabado As New TableSchema.TableColumn(schema)
				colvarTemActividadesAoSabado.ColumnName = "TemActividadesAoSabado"
				colvarTemActividadesAoSabado.DataType = DbType.Boolean
				colvarTemActividadesAoSabado.MaxLength = 0
				colvarTemActividadesAoSabado.AutoIncrement = False
				colvarTemActividadesAoSabado.IsNullable = True
				colvarTemActividadesAoSabado.IsPrimaryKey = False
				colvarTemActividadesAoSabado.IsForeignKey = False
				colvarTemActividadesAoSabado.IsReadOnly = False
				schema.Columns.Add(colvarTemActividadesAoSabado)

				' Setting BaseSchema marks the schema as built, and registering it with the
				' provider makes it available by table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_PermicoesActividadesDias", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_PermicoesActividadesDias")> _
		Public Property Pk_PermicoesActividadesDias() As Integer
			Get
				' Read as a plain Integer, since the key cannot be null.
				Return GetColumnValue(Of Integer)(Columns.Pk_PermicoesActividadesDias)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PermicoesActividadesDias, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null FK_Escola is returned as 0, so a record with no school and one with a
				' stored 0 look the same here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes a null. True writes 0 only if the column was null, so an existing
				' key is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TemActividadesAoSabado")> _
		Public Property TemActividadesAoSabado() As Boolean
			Get
				' A null is returned as False; TemActividadesAoSabadoHasValue tells a null apart
				' from a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemActividadesAoSabado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemActividadesAoSabado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemActividadesAoSabadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemActividadesAoSabado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: the column is null and True is set, so it becomes False and HasValue
				' reads True. If the column already holds True, setting True leaves it as it is.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemActividadesAoSabado)
				If Not value Then
					SetColumnValue(Columns.TemActividadesAoSabado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemActividadesAoSabado, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_PermicoesActividadesDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TemActividadesAoSabadoColumn() As TableSchema.TableColumn
			Get
				' Index 2 matches the last Add. A new column must be appended after it for these
				' positions to stay right.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Its name strings must match the ColumnName values in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required instance member, because every other field in the structure is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_PermicoesActividadesDias As String = "PK_PermicoesActividadesDias"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared TemActividadesAoSabado As String = "TemActividadesAoSabado"
		End Structure
#End Region
	End Class
End Namespace
