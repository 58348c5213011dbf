Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroSeguros table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroSeguro
		Inherits ActiveRecord(Of FicheiroSeguro)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps runs before SetDefaults so defaults are applied to a built FicheiroSeguros
		''' schema. MarkNew then flags the record for insertion.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False leaves the record with no defaults applied. True applies them through
		''' ForceDefaults rather than SetDefaults.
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
		''' Loads the row whose PK_FicheiroSeguros key equals keyID. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns strings, such as Columns.Ano, so it matches a
		''' registered column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through this, so column access always finds
		''' a built schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema lazily on first access, letting CreateQuery and the typed
				' column properties run before any record exists.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard limits construction and provider registration to the first call.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderVencimentos. AddSchema
				' at the end registers under the same name.
				Dim schema As New TableSchema.Table("FicheiroSeguros", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in the order Mes, Ano, PK_FicheiroSeguros, ValorDiarioSR,
				' CreatedOn, ModifiedOn, giving indexes 0 to 5. The typed column properties rely
				' on those indexes.
				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				' The primary key sits at index 2, after Mes and Ano. It is non-nullable and
				' auto-increment, so the database generates it.
				Dim colvarPk_FicheiroSeguros As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroSeguros.ColumnName = "PK_FicheiroSeguros"
				colvarPk_FicheiroSeguros.DataType = DbType.Int32
				colvarPk_FicheiroSeguros.MaxLength = 0
				colvarPk_FicheiroSeguros.AutoIncrement = True
				colvarPk_FicheiroSeguros.IsNullable = False
				colvarPk_FicheiroSeguros.IsPrimaryKey = True
				colvarPk_FicheiroSeguros.IsForeignKey = False
				colvarPk_FicheiroSeguros.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroSeguros)

				' ValorDiarioSR is a nullable Double; its property reports null as 0.
				Dim colvarValorDiarioSR As New TableSchema.TableColumn(schema)
				colvarValorDiarioSR.ColumnName = "ValorDiarioSR"
				colvarValorDiarioSR.DataType = DbType.Double
				colvarValorDiarioSR.MaxLength = 0
				colvarValorDiarioSR.AutoIncrement = False
				colvarValorDiarioSR.IsNullable = True
				colvarValorDiarioSR.IsPrimaryKey = False
				colvarValorDiarioSR.IsForeignKey = False
				colvarValorDiarioSR.IsReadOnly = False
				schema.Columns.Add(colvarValorDiarioSR)

				' CreatedOn and ModifiedOn are ordinary nullable DateTime columns in this schema,
				' at indexes 4 and 5.
				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' Assigning BaseSchema satisfies the Schema property's null check, and AddSchema
				' registers the table with the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("FicheiroSeguros", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Goes through Schema rather than BaseSchema so the schema is built if nothing has
			' built it yet.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				' A null month is reported as 0, so an unset Mes and a stored 0 are
				' indistinguishable here. MesHasValue separates them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				' False stores null. True on a null Mes writes 0, so Mes returns 0 and MesHasValue
				' becomes True. If Mes already holds 3, setting True leaves 3.
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				' Same null-to-0 mapping as Mes. Use AnoHasValue to know whether a year was
				' actually stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				' False nulls Ano. True fills 0 only when it is null, leaving an existing year
				' unchanged.
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_FicheiroSeguros")> _
		Public Property Pk_FicheiroSeguros() As Integer
			Get
				' The key is non-nullable, so it is read directly without a null check.
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroSeguros)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroSeguros, value)
			End Set
		End Property

		<XmlAttribute("ValorDiarioSR")> _
		Public Property ValorDiarioSR() As Double
			Get
				' A null Double is reported as 0, so an unset ValorDiarioSR and a stored 0 are
				' indistinguishable without ValorDiarioSRHasValue.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiarioSR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDiarioSR, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDiarioSRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiarioSR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiarioSR)
				' False nulls the column. True writes 0 only when it is null, so a stored 12.5
				' stays 12.5.
				If Not value Then
					SetColumnValue(Columns.ValorDiarioSR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDiarioSR, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A null CreatedOn is reported as 1 January 1900, so that date in the result may
				' mean the column is empty. CreatedOnHasValue tells the two cases apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				' True on a null column writes 1 January 1900, after which CreatedOn returns that
				' date and CreatedOnHasValue reads True.
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' Null is reported as 1 January 1900, as with CreatedOn.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				' False nulls ModifiedOn. True fills 1 January 1900 only when it is null.
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				' Index 0 is Mes, the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_FicheiroSegurosColumn() As TableSchema.TableColumn
			Get
				' Index 2 is the primary key, which is not first in this table.
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDiarioSRColumn() As TableSchema.TableColumn
			Get
				' Index 3 is ValorDiarioSR.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				' Index 5 is ModifiedOn, the last column added. Adding a column before it in
				' GetTableSchema would shift this index.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This instance field is there because a structure needs at least one instance member.
			''' Pk_FicheiroSeguros holds the schema spelling PK_FicheiroSeguros.
			''' </summary>
			Dim x As Integer
			Public Shared Mes As String = "Mes"
			Public Shared Ano As String = "Ano"
			Public Shared Pk_FicheiroSeguros As String = "PK_FicheiroSeguros"
			Public Shared ValorDiarioSR As String = "ValorDiarioSR"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared ModifiedOn As String = "ModifiedOn"
		End Structure
#End Region
	End Class
End Namespace
