Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the Remun1Faltas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Remun1Falta
		Inherits ActiveRecord(Of Remun1Falta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank row. The schema is set up first, then column defaults are applied, then
		''' MarkNew flags the record as new so that a later save by the ActiveRecord base takes the
		''' insert path.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. Defaults come
		''' only from ForceDefaults and only when useDatabaseDefaults is True, so passing False
		''' leaves every column unset before MarkNew.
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
		''' Loads an existing row whose primary key (PK_Remun1Falta) equals keyID. MarkNew is not
		''' called here, so the record keeps the state LoadByKey leaves it in.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. For example, New Remun1Falta(Columns.IDVencimento, 12) asks
		''' LoadByParam for a row whose IDVencimento is 12. Take the name from the Columns structure
		''' so it matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before anything else, so the table schema exists before
		''' defaults are set or a row is loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Lazy check, so shared members such as CreateQuery and the typed column
				' properties work before any instance has been constructed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Guard that makes the schema build run once per type. Later calls leave the existing
			' BaseSchema in place.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Remun1Faltas", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in the order IDVencimento, FK_FaltaFuncionario,
				' PK_Remun1Falta. The typed column properties read them back by positions 0, 1 and
				' 2, so reordering these blocks changes what those properties return.
				Dim colvarIDVencimento As New TableSchema.TableColumn(schema)
				colvarIDVencimento.ColumnName = "IDVencimento"
				colvarIDVencimento.DataType = DbType.Int32
				colvarIDVencimento.MaxLength = 0
				colvarIDVencimento.AutoIncrement = False
				colvarIDVencimento.IsNullable = True
				colvarIDVencimento.IsPrimaryKey = False
				colvarIDVencimento.IsForeignKey = False
				colvarIDVencimento.IsReadOnly = False
				schema.Columns.Add(colvarIDVencimento)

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

				Dim colvarPk_Remun1Falta As New TableSchema.TableColumn(schema)
				colvarPk_Remun1Falta.ColumnName = "PK_Remun1Falta"
				colvarPk_Remun1Falta.DataType = DbType.Int32
				colvarPk_Remun1Falta.MaxLength = 0
				' The key is generated by the database and cannot be null, which is why
				' Pk_Remun1Falta reads a plain Integer rather than a Nullable.
				colvarPk_Remun1Falta.AutoIncrement = True
				colvarPk_Remun1Falta.IsNullable = False
				colvarPk_Remun1Falta.IsPrimaryKey = True
				colvarPk_Remun1Falta.IsForeignKey = False
				colvarPk_Remun1Falta.IsReadOnly = False
				schema.Columns.Add(colvarPk_Remun1Falta)

				BaseSchema = schema
				' Registers the finished schema under the table name with the same provider the
				' Table constructor above was bound to.
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("Remun1Faltas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' In XML this serializes the getter's result, so a null column is written as 0; the
		''' HasValue companion is XmlIgnore and carries no null marker.
		''' </summary>
		<XmlAttribute("IDVencimento")> _
		Public Property IDVencimento() As Integer
			Get
				' A database null comes back as 0, so a returned 0 cannot be told apart from a
				' stored 0. Check IDVencimentoHasValue to distinguish them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDVencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDVencimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDVencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDVencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes Nothing. Setting True writes 0 only when the column is
				' currently null, so a stored 7 stays 7 while a null becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDVencimento)
				If Not value Then
					SetColumnValue(Columns.IDVencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDVencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The XML attribute is spelled Fk_FaltaFuncionario, while the database column set in
		''' Columns is FK_FaltaFuncionario.
		''' </summary>
		<XmlAttribute("Fk_FaltaFuncionario")> _
		Public Property Fk_FaltaFuncionario() As Integer
			Get
				' Same null-to-0 mapping as IDVencimento; use Fk_FaltaFuncionarioHasValue to tell
				' null from 0.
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

		<XmlAttribute("Pk_Remun1Falta")> _
		Public Property Pk_Remun1Falta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Remun1Falta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Remun1Falta, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 is valid only because IDVencimento was the first column added in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property IDVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FaltaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_Remun1FaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member; this field meets
			''' that rule, and callers use only the shared names.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These names are passed to GetColumnValue, SetColumnValue and LoadByParam, and they
			''' match the ColumnName values given in GetTableSchema.
			''' </summary>
			Public Shared IDVencimento As String = "IDVencimento"
			Public Shared Fk_FaltaFuncionario As String = "FK_FaltaFuncionario"
			Public Shared Pk_Remun1Falta As String = "PK_Remun1Falta"
		End Structure
#End Region
	End Class
End Namespace
