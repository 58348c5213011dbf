Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ReuniaoEncarregadoEducacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ReuniaoEncarregadoEducacao
		Inherits ActiveRecord(Of ReuniaoEncarregadoEducacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema comes first, then the defaults; MarkNew then flags the object as a row not
		''' yet in the table, so saving it inserts rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, neither SetDefaults nor ForceDefaults runs, so the columns start without
		''' defaults.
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
		''' Looks the meeting up by its primary key; the object is not marked new, so its state is
		''' whatever LoadByKey leaves.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; pass a Columns string such as Columns.Fk_Turma so the name
		''' matches the schema.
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
		''' Builds the shared schema on demand when no instance has been constructed yet.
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
		''' Guarded by IsSchemaInitialized so the schema is built once per type. Column positions
		''' follow the Add order, 0 key, 1 Data, 2 FK_Turma, 3 Encerrada, and the typed column
		''' properties rely on exactly these indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ReuniaoEncarregadoEducacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ReuniaoEncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarPk_ReuniaoEncarregadoEducacao.ColumnName = "PK_ReuniaoEncarregadoEducacao"
				colvarPk_ReuniaoEncarregadoEducacao.DataType = DbType.Int32
				colvarPk_ReuniaoEncarregadoEducacao.MaxLength = 0
				' Auto-incremented, non-nullable key, generated by the database rather than
				' supplied by callers.
				colvarPk_ReuniaoEncarregadoEducacao.AutoIncrement = True
				colvarPk_ReuniaoEncarregadoEducacao.IsNullable = False
				colvarPk_ReuniaoEncarregadoEducacao.IsPrimaryKey = True
				colvarPk_ReuniaoEncarregadoEducacao.IsForeignKey = False
				colvarPk_ReuniaoEncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ReuniaoEncarregadoEducacao)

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

				' FK_Turma is not flagged as a foreign key in this schema, even though its name
				' suggests one.
				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarEncerrada As New TableSchema.TableColumn(schema)
				colvarEncerrada.ColumnName = "Encerrada"
				' Declared as a nullable Boolean, so the column can hold true, false or null; the
				' property getter folds null into False.
				colvarEncerrada.DataType = DbType.Boolean
				colvarEncerrada.MaxLength = 0
				colvarEncerrada.AutoIncrement = False
				colvarEncerrada.IsNullable = True
				colvarEncerrada.IsPrimaryKey = False
				colvarEncerrada.IsForeignKey = False
				colvarEncerrada.IsReadOnly = False
				schema.Columns.Add(colvarEncerrada)

				' After BaseSchema is set, the Schema property no longer rebuilds, and the
				' provider can resolve the table by name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ReuniaoEncarregadoEducacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ReuniaoEncarregadoEducacao")> _
		Public Property Pk_ReuniaoEncarregadoEducacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ReuniaoEncarregadoEducacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ReuniaoEncarregadoEducacao, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null date reads back as 1 January 1900, so that date cannot be told apart from
				' a missing one; use DataHasValue.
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
		''' Setting True on a null column stores 1 January 1900, so Data returns the same value as
		''' before while DataHasValue now reports True. Setting False clears the column to null. An
		''' existing date is never overwritten.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' Null reads back as 0; Fk_TurmaHasValue separates an unset class from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 0 only if the column is null, so an existing class
		''' reference is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Encerrada")> _
		Public Property Encerrada() As Boolean
			Get
				' Null reads back as False, so False alone does not show whether the flag was ever
				' stored; EncerradaHasValue does.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Encerrada, value)
			End Set
		End Property

		''' <summary>
		''' Setting True when the column is null stores False, leaving the Encerrada result
		''' unchanged but making the column non-null.
		''' </summary>
		<XmlIgnore()> _
		Public Property EncerradaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrada)
				If Not value Then
					SetColumnValue(Columns.Encerrada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Encerrada, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 must remain the key column, since these typed accessors resolve columns by
		''' position in Schema.Columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_ReuniaoEncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EncerradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names as stored in the database, used as keys by every property accessor; they
		''' must stay equal to the ColumnName strings in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ReuniaoEncarregadoEducacao As String = "PK_ReuniaoEncarregadoEducacao"
			Public Shared Data As String = "Data"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Encerrada As String = "Encerrada"
		End Structure
#End Region
	End Class
End Namespace
