Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EpocasRecuperacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EpocasRecuperacao
		Inherits ActiveRecord(Of EpocasRecuperacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record: the schema is ensured, defaults are applied, and the record is
		''' marked new so that Save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True, and the
		''' record is marked new either way.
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
		''' Loads the row whose PK_EpocaRecuperacao equals keyID, after the defaults have been
		''' applied.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
		''' Builds the schema on first access when BaseSchema is still unset, so the column
		''' properties work without an instance.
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
			' The schema is built only while it is not initialized, so its three columns are
			' registered with the provider once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EpocasRecuperacao", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EpocaRecuperacao As New TableSchema.TableColumn(schema)
				colvarPk_EpocaRecuperacao.ColumnName = "PK_EpocaRecuperacao"
				colvarPk_EpocaRecuperacao.DataType = DbType.Int32
				colvarPk_EpocaRecuperacao.MaxLength = 0
				colvarPk_EpocaRecuperacao.AutoIncrement = True
				colvarPk_EpocaRecuperacao.IsNullable = False
				colvarPk_EpocaRecuperacao.IsPrimaryKey = True
				colvarPk_EpocaRecuperacao.IsForeignKey = False
				colvarPk_EpocaRecuperacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_EpocaRecuperacao)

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

				' FK_Escola is the only column flagged as a foreign key, referring to D_Escola. It
				' and Ano are nullable; the key is not.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' The columns sit at positions PK 0, Ano 1, FK_Escola 2. The typed column
				' properties below depend on these positions.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_EpocasRecuperacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EpocaRecuperacao")> _
		Public Property Pk_EpocaRecuperacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EpocaRecuperacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EpocaRecuperacao, value)
			End Set
		End Property

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				' A NULL Ano reads as 0. AnoHasValue separates NULL from a stored zero.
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
				' False writes NULL. True writes 0 only if the column is NULL, so an Ano of 3
				' stays 3, while a NULL Ano becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A NULL school key reads as 0. Check Fk_EscolaHasValue before treating 0 as a
				' stored key.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 holds the key because GetTableSchema adds it first. Adding columns before it
		''' would shift every index here.
		''' </summary>
		Public Shared ReadOnly Property Pk_EpocaRecuperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by the properties and by LoadByParam. The field x
		''' exists only because a Visual Basic structure needs an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EpocaRecuperacao As String = "PK_EpocaRecuperacao"
			Public Shared Ano As String = "Ano"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Activo As String = "Activo"
		End Structure
#End Region
	End Class
End Namespace
