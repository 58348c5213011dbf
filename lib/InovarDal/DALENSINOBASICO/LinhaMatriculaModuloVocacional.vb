Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaMatriculaModuloVocacional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaMatriculaModuloVocacional
		Inherits ActiveRecord(Of LinhaMatriculaModuloVocacional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank-record constructor. It builds the schema first, then applies defaults, then calls
		''' MarkNew so a save inserts a new M_LinhaMatriculaModuloVocacional row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults entirely. Only a True argument applies defaults, through
		''' ForceDefaults; False leaves every column unset.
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
		''' Loads the row whose PK_LinhaMatriculaModuloVocacional equals keyID. Defaults are applied
		''' before the load, and the record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Matches columnName against columnValue. Take the name from this class's Columns
		''' structure, since this table has fewer columns than LinhaMatriculaModulo.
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
		''' Builds the definition when BaseSchema is still Nothing, so the shared accessors below
		''' can be used without creating an instance.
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
		''' Guarded by IsSchemaInitialized. It defines seven columns, and their Add order gives the
		''' positions 0 to 6 that the typed column accessors rely on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_LinhaMatriculaModuloVocacional", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This is the only primary key and the only non-nullable column; its value is
				' generated on insert because AutoIncrement is set.
				Dim colvarPk_LinhaMatriculaModuloVocacional As New TableSchema.TableColumn(schema)
				colvarPk_LinhaMatriculaModuloVocacional.ColumnName = "PK_LinhaMatriculaModuloVocacional"
				colvarPk_LinhaMatriculaModuloVocacional.DataType = DbType.Int32
				colvarPk_LinhaMatriculaModuloVocacional.MaxLength = 0
				colvarPk_LinhaMatriculaModuloVocacional.AutoIncrement = True
				colvarPk_LinhaMatriculaModuloVocacional.IsNullable = False
				colvarPk_LinhaMatriculaModuloVocacional.IsPrimaryKey = True
				colvarPk_LinhaMatriculaModuloVocacional.IsForeignKey = False
				colvarPk_LinhaMatriculaModuloVocacional.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaMatriculaModuloVocacional)

				Dim colvarDataSituacao As New TableSchema.TableColumn(schema)
				colvarDataSituacao.ColumnName = "DataSituacao"
				colvarDataSituacao.DataType = DbType.DateTime
				colvarDataSituacao.MaxLength = 0
				colvarDataSituacao.AutoIncrement = False
				colvarDataSituacao.IsNullable = True
				colvarDataSituacao.IsPrimaryKey = False
				colvarDataSituacao.IsForeignKey = False
				colvarDataSituacao.IsReadOnly = False
				schema.Columns.Add(colvarDataSituacao)

				' Every FK_ column in this table is a nullable Int32 declared with IsForeignKey =
				' False, so the schema records no relation for it.
				Dim colvarFk_MatrizModuloVocacional As New TableSchema.TableColumn(schema)
				colvarFk_MatrizModuloVocacional.ColumnName = "FK_MatrizModuloVocacional"
				colvarFk_MatrizModuloVocacional.DataType = DbType.Int32
				colvarFk_MatrizModuloVocacional.MaxLength = 0
				colvarFk_MatrizModuloVocacional.AutoIncrement = False
				colvarFk_MatrizModuloVocacional.IsNullable = True
				colvarFk_MatrizModuloVocacional.IsPrimaryKey = False
				colvarFk_MatrizModuloVocacional.IsForeignKey = False
				colvarFk_MatrizModuloVocacional.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizModuloVocacional)

				Dim colvarFk_Situacao As New TableSchema.TableColumn(schema)
				colvarFk_Situacao.ColumnName = "FK_Situacao"
				colvarFk_Situacao.DataType = DbType.Int32
				colvarFk_Situacao.MaxLength = 0
				colvarFk_Situacao.AutoIncrement = False
				colvarFk_Situacao.IsNullable = True
				colvarFk_Situacao.IsPrimaryKey = False
				colvarFk_Situacao.IsForeignKey = False
				colvarFk_Situacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_Situacao)

				Dim colvarFk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
				colvarFk_LinhaMatricula.DataType = DbType.Int32
				colvarFk_LinhaMatricula.MaxLength = 0
				colvarFk_LinhaMatricula.AutoIncrement = False
				colvarFk_LinhaMatricula.IsNullable = True
				colvarFk_LinhaMatricula.IsPrimaryKey = False
				colvarFk_LinhaMatricula.IsForeignKey = False
				colvarFk_LinhaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatricula)

				' DeletedBy is a nullable string, and DeletedOn below is a nullable DateTime.
				' Nothing in this class sets either one automatically.
				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				' The definition is registered under the table name, inside the guard, with the
				' same provider named when the table was constructed.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_LinhaMatriculaModuloVocacional", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema rather than BaseSchema so the definition is built on first use.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the column is declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_LinhaMatriculaModuloVocacional")> _
		Public Property Pk_LinhaMatriculaModuloVocacional() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaModuloVocacional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaMatriculaModuloVocacional, value)
			End Set
		End Property

		''' <summary>
		''' A NULL DataSituacao reads as the placeholder DateTime built here. The setter always
		''' stores a real value; only DataSituacaoHasValue = False writes NULL.
		''' </summary>
		<XmlAttribute("DataSituacao")> _
		Public Property DataSituacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSituacao, value)
			End Set
		End Property

		''' <summary>
		''' Setting True stores the placeholder only when the column is NULL and keeps an existing
		''' date. The flag is excluded from XML, so a NULL survives serialization only as the
		''' placeholder.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSituacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao)
				If Not value Then
					SetColumnValue(Columns.DataSituacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSituacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Example: with FK_MatrizModuloVocacional NULL, this returns 0 and the
		''' HasValue flag is False. Assigning 0 keeps the getter at 0 but turns the flag True.
		''' </summary>
		<XmlAttribute("Fk_MatrizModuloVocacional")> _
		Public Property Fk_MatrizModuloVocacional() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizModuloVocacional, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 0. Setting True on a column already holding a key
		''' leaves it unchanged. Setting False clears the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatrizModuloVocacionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizModuloVocacional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizModuloVocacional, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps NULL to 0; Fk_SituacaoHasValue tells NULL from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Situacao")> _
		Public Property Fk_Situacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Situacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Situacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SituacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Situacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Situacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Situacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Situacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps NULL to 0, like the other FK_ properties; Fk_LinhaMatriculaHasValue distinguishes
		''' the two.
		''' </summary>
		<XmlAttribute("Fk_LinhaMatricula")> _
		Public Property Fk_LinhaMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' There is no HasValue companion: a NULL DeletedBy comes back as Nothing, not as a
		''' placeholder.
		''' </summary>
		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		''' <summary>
		''' An unset DeletedOn reads as the placeholder DateTime, never as Nothing. Test
		''' DeletedOnHasValue rather than comparing this getter's result to decide whether the
		''' column is NULL.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True stores the placeholder only when the column is
		''' NULL, so an existing DeletedOn is never overwritten through this flag.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions follow the Add order in GetTableSchema: 0 for the key, then DataSituacao, up
		''' to 6 for DeletedOn. Keep these indexes in step with that method.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaMatriculaModuloVocacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataSituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizModuloVocacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the column names passed to GetColumnValue and SetColumnValue. Each
		''' must equal a ColumnName in GetTableSchema, keeping the schema's PK_ and FK_ spelling
		''' even though the field names use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_LinhaMatriculaModuloVocacional As String = "PK_LinhaMatriculaModuloVocacional"
			Public Shared DataSituacao As String = "DataSituacao"
			Public Shared Fk_MatrizModuloVocacional As String = "FK_MatrizModuloVocacional"
			Public Shared Fk_Situacao As String = "FK_Situacao"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared DeletedOn As String = "DeletedOn"
		End Structure
#End Region
	End Class
End Namespace
