Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosBaseFaltasInjustificadas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosBaseFaltasInjustificada
		Inherits ActiveRecord(Of VencimentosBaseFaltasInjustificada)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New record for insertion: schema first, then defaults, then MarkNew so that saving it
		''' inserts.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False neither SetDefaults nor ForceDefaults runs; with True only ForceDefaults
		''' does. MarkNew runs in both cases.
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
		''' keyID is matched against PK_VencimentoBaseFaltaInjustificada, the single IsPrimaryKey
		''' column; defaults set beforehand are replaced by loaded values, and the record is not
		''' marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Use a Columns value for columnName, e.g. Columns.TemposHoras, so it names a column
		''' defined in GetTableSchema.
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
		''' A read with BaseSchema Nothing builds the schema; later reads reuse the cached Table.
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
		''' The body runs only while IsSchemaInitialized is false. Columns go in as
		''' PK_VencimentoBaseFaltaInjustificada, FK_Vencimento, FK_FaltaFuncionario, TemposHoras,
		''' and the typed column properties read them by those positions, 0 to 3.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Plural table name against a singular class name; keep it identical to the
				' AddSchema argument below.
				Dim schema As New TableSchema.Table("VencimentosBaseFaltasInjustificadas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Added first here, unlike in VencimentosBaseFaltasGreve where the key sits at
				' index 1.
				Dim colvarPk_VencimentoBaseFaltaInjustificada As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoBaseFaltaInjustificada.ColumnName = "PK_VencimentoBaseFaltaInjustificada"
				colvarPk_VencimentoBaseFaltaInjustificada.DataType = DbType.Int32
				colvarPk_VencimentoBaseFaltaInjustificada.MaxLength = 0
				colvarPk_VencimentoBaseFaltaInjustificada.AutoIncrement = True
				colvarPk_VencimentoBaseFaltaInjustificada.IsNullable = False
				colvarPk_VencimentoBaseFaltaInjustificada.IsPrimaryKey = True
				colvarPk_VencimentoBaseFaltaInjustificada.IsForeignKey = False
				colvarPk_VencimentoBaseFaltaInjustificada.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoBaseFaltaInjustificada)

				' FK_Vencimento precedes FK_FaltaFuncionario in this table, the reverse of
				' VencimentosBaseFaltasJustificada, so their typed column indexes differ.
				Dim colvarFk_Vencimento As New TableSchema.TableColumn(schema)
				colvarFk_Vencimento.ColumnName = "FK_Vencimento"
				colvarFk_Vencimento.DataType = DbType.Int32
				colvarFk_Vencimento.MaxLength = 0
				colvarFk_Vencimento.AutoIncrement = False
				colvarFk_Vencimento.IsNullable = True
				colvarFk_Vencimento.IsPrimaryKey = False
				colvarFk_Vencimento.IsForeignKey = False
				colvarFk_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vencimento)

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

				Dim colvarTemposHoras As New TableSchema.TableColumn(schema)
				colvarTemposHoras.ColumnName = "TemposHoras"
				colvarTemposHoras.DataType = DbType.Double
				colvarTemposHoras.MaxLength = 0
				colvarTemposHoras.AutoIncrement = False
				colvarTemposHoras.IsNullable = True
				colvarTemposHoras.IsPrimaryKey = False
				colvarTemposHoras.IsForeignKey = False
				colvarTemposHoras.IsReadOnly = False
				schema.Columns.Add(colvarTemposHoras)

				' BaseSchema is set and the schema registered with the provider only once all four
				' columns exist.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosBaseFaltasInjustificadas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer read: the key column is non-nullable, so there is no NULL mapping and no
		''' HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_VencimentoBaseFaltaInjustificada")> _
		Public Property Pk_VencimentoBaseFaltaInjustificada() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoBaseFaltaInjustificada)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoBaseFaltaInjustificada, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, and XML output writes that 0 because Fk_VencimentoHasValue is
		''' XmlIgnore.
		''' </summary>
		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Vencimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL; True writes 0 only over a NULL, so a stored 9 stays 9.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern: NULL becomes 0, and the setter always stores the given Integer, never
		''' NULL.
		''' </summary>
		<XmlAttribute("Fk_FaltaFuncionario")> _
		Public Property Fk_FaltaFuncionario() As Integer
			Get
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FaltaFuncionario)
				If Not value Then
					SetColumnValue(Columns.Fk_FaltaFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FaltaFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL and a stored 0 both read as 0; TemposHorasHasValue tells them apart.
		''' </summary>
		<XmlAttribute("TemposHoras")> _
		Public Property TemposHoras() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TemposHoras)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TemposHoras, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemposHorasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TemposHoras) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: NULL set True becomes 0, 3.5 set True stays 3.5, and set False becomes
				' NULL.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TemposHoras)
				If Not value Then
					SetColumnValue(Columns.TemposHoras, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemposHoras, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key here because GetTableSchema adds it first; moving columns there would
		''' shift these indexes.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentoBaseFaltaInjustificadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 in this class, while FK_Vencimento sits at index 2 in both sibling classes.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FaltaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TemposHorasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database names for GetColumnValue, SetColumnValue and LoadByParam; each must equal a
		''' ColumnName from GetTableSchema, FK_/PK_ casing included.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Exists because a VB Structure needs an instance member; the Shared fields do not
			''' count.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_VencimentoBaseFaltaInjustificada As String = "PK_VencimentoBaseFaltaInjustificada"
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared Fk_FaltaFuncionario As String = "FK_FaltaFuncionario"
			Public Shared TemposHoras As String = "TemposHoras"
		End Structure
#End Region
	End Class
End Namespace
