Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacoesArtistico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacoesArtistico
		Inherits ActiveRecord(Of HabilitacoesArtistico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. The schema is built first so that SetDefaults has column
		''' metadata to work from. MarkNew then flags the object as new, so a later save inserts a
		''' row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With False, the
		''' columns start unset; with True, ForceDefaults fills them instead. In both cases MarkNew
		''' leaves the object as a new, unsaved row.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the parameterless and the two loading constructors one shared defaulting step. In
		''' the loading constructors it runs before the load, so any value read from the row
		''' replaces the default.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose PK_HabilitacoesArtistico equals keyID, after the defaults
		''' are set. This constructor has no MarkNew call, so it does not declare the row new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column match. Pass one of the Columns strings as columnName, for
		''' example Columns.AnoLetivo with 2015, so the name matches a column registered in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter call this before touching columns. It only
		''' delegates to GetTableSchema, whose guard makes repeat calls cheap.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use, so shared members such as CreateQuery and the typed
		''' column properties work before any instance exists.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema stays Nothing until GetTableSchema has run once.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Describes D_HabilitacoesArtistico in the dbo schema on the SubSonicProviderIdentificacao
		''' provider. The IsSchemaInitialized guard means the column list is built only once.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_HabilitacoesArtistico", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order below fixes each column's position. The typed column properties
				' read columns back by index, so inserting or moving a column shifts every later
				' index.
				Dim colvarPk_HabilitacoesArtistico As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacoesArtistico.ColumnName = "PK_HabilitacoesArtistico"
				colvarPk_HabilitacoesArtistico.DataType = DbType.Int32
				colvarPk_HabilitacoesArtistico.MaxLength = 0
				' This is the identity key: the database supplies its value on insert, and it is
				' the column LoadByKey matches. It is the only column declared non-nullable.
				colvarPk_HabilitacoesArtistico.AutoIncrement = True
				colvarPk_HabilitacoesArtistico.IsNullable = False
				colvarPk_HabilitacoesArtistico.IsPrimaryKey = True
				colvarPk_HabilitacoesArtistico.IsForeignKey = False
				colvarPk_HabilitacoesArtistico.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacoesArtistico)

				Dim colvarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarAnoLetivo.ColumnName = "AnoLetivo"
				colvarAnoLetivo.DataType = DbType.Int32
				colvarAnoLetivo.MaxLength = 0
				colvarAnoLetivo.AutoIncrement = False
				colvarAnoLetivo.IsNullable = True
				colvarAnoLetivo.IsPrimaryKey = False
				colvarAnoLetivo.IsForeignKey = False
				colvarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivo)

				Dim colvarDisciplinaTexto As New TableSchema.TableColumn(schema)
				colvarDisciplinaTexto.ColumnName = "DisciplinaTexto"
				colvarDisciplinaTexto.DataType = DbType.String
				colvarDisciplinaTexto.MaxLength = 0
				colvarDisciplinaTexto.AutoIncrement = False
				colvarDisciplinaTexto.IsNullable = True
				colvarDisciplinaTexto.IsPrimaryKey = False
				colvarDisciplinaTexto.IsForeignKey = False
				colvarDisciplinaTexto.IsReadOnly = False
				schema.Columns.Add(colvarDisciplinaTexto)

				' FK_Disciplina references D_Disciplina but is nullable, so a row may carry no
				' discipline link.
				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "D_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				' The second foreign key, to D_Habilitacoes_Basicoes, is also nullable.
				Dim colvarFk_Habilitacoes_Basico As New TableSchema.TableColumn(schema)
				colvarFk_Habilitacoes_Basico.ColumnName = "FK_Habilitacoes_Basico"
				colvarFk_Habilitacoes_Basico.DataType = DbType.Int32
				colvarFk_Habilitacoes_Basico.MaxLength = 0
				colvarFk_Habilitacoes_Basico.AutoIncrement = False
				colvarFk_Habilitacoes_Basico.IsNullable = True
				colvarFk_Habilitacoes_Basico.IsPrimaryKey = False
				colvarFk_Habilitacoes_Basico.IsForeignKey = True
				colvarFk_Habilitacoes_Basico.IsReadOnly = False
				colvarFk_Habilitacoes_Basico.ForeignKeyTableName = "D_Habilitacoes_Basicoes"
				schema.Columns.Add(colvarFk_Habilitacoes_Basico)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				' ModifiedBy and ModifiedOn are ordinary nullable columns. Nothing in this class
				' fills them automatically.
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

				' Nota is a Double, while NotaExame below is a String. The two grade columns
				' therefore go through different property types and null rules.
				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				colvarNota.DataType = DbType.Double
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				Dim colvarNotaExame As New TableSchema.TableColumn(schema)
				colvarNotaExame.ColumnName = "NotaExame"
				colvarNotaExame.DataType = DbType.String
				colvarNotaExame.MaxLength = 0
				colvarNotaExame.AutoIncrement = False
				colvarNotaExame.IsNullable = True
				colvarNotaExame.IsPrimaryKey = False
				colvarNotaExame.IsForeignKey = False
				colvarNotaExame.IsReadOnly = False
				schema.Columns.Add(colvarNotaExame)

				' Assigning BaseSchema is what the Schema getter checks on later calls. AddSchema
				' also registers the table with the provider under its table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacoesArtistico", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table. Reading Schema first builds the schema if no instance
		''' has been created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HabilitacoesArtistico")> _
		Public Property Pk_HabilitacoesArtistico() As Integer
			Get
				' Read directly as Integer with no null handling, because the key column is not
				' nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesArtistico)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacoesArtistico, value)
			End Set
		End Property

		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				' A null AnoLetivo reads as 0, so a 0 here cannot be told apart from a stored 0
				' without AnoLetivoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML output. It only reports, or switches, whether AnoLetivo holds null.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes 0 only when the column is null
				' and keeps any present value. Example: null then True gives 0; 2014 then True
				' stays 2014.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DisciplinaTexto")> _
		Public Property DisciplinaTexto() As String
			Get
				' String columns pass null through unchanged, so there is no HasValue companion
				' for them.
				Return GetColumnValue(Of String)(Columns.DisciplinaTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DisciplinaTexto, value)
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A null FK_Disciplina reads as 0. Use Fk_DisciplinaHasValue to learn whether a
				' D_Disciplina key is actually stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning the flag off clears the link. Turning it on for a null column stores 0,
				' which on save becomes the key value 0 rather than an empty link.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Habilitacoes_Basico")> _
		Public Property Fk_Habilitacoes_Basico() As Integer
			Get
				' Same null-to-0 mapping for the D_Habilitacoes_Basicoes link.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes_Basico)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Habilitacoes_Basico, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Habilitacoes_BasicoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes_Basico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing writes null. Enabling a null column writes 0, and an existing key is
				' left untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes_Basico)
				If Not value Then
					SetColumnValue(Columns.Fk_Habilitacoes_Basico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Habilitacoes_Basico, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' A null ModifiedOn is returned as 1 January 1900, not as an exception. Compare
				' against that date or check ModifiedOnHasValue.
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
				' Enabling a null ModifiedOn stores the same 1900-01-01 value the getter reports
				' for null, so reads before and after agree.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Nota")> _
		Public Property Nota() As Double
			Get
				' A missing Nota reads as 0.0, which looks like a real zero grade unless
				' NotaHasValue is checked.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Nota)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NotaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Nota) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True stores 0 only if Nota is null, so an existing grade such
				' as 14.5 is kept.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Nota)
				If Not value Then
					SetColumnValue(Columns.Nota, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NotaExame")> _
		Public Property NotaExame() As String
			Get
				' NotaExame is text and is returned exactly as stored, including null.
				Return GetColumnValue(Of String)(Columns.NotaExame)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaExame, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is PK_HabilitacoesArtistico because it is the first column added in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacoesArtisticoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DisciplinaTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				' Index 3 is FK_Disciplina: the key, AnoLetivo and DisciplinaTexto take positions
				' 0 to 2.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Habilitacoes_BasicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				' Index 7 resolves to Nota because Nota is the eighth column added.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NotaExameColumn() As TableSchema.TableColumn
			Get
				' NotaExame is the ninth and last column, so 8 is the highest valid index.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings used by every property accessor. Each value must equal a
		''' ColumnName set in GetTableSchema; for example, Columns.Fk_Disciplina holds
		''' "FK_Disciplina".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The field is spelled Pk_, while its value keeps the PK_ spelling registered in the
			''' schema.
			''' </summary>
			Public Shared Pk_HabilitacoesArtistico As String = "PK_HabilitacoesArtistico"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared DisciplinaTexto As String = "DisciplinaTexto"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Habilitacoes_Basico As String = "FK_Habilitacoes_Basico"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared Nota As String = "Nota"
			Public Shared NotaExame As String = "NotaExame"
		End Structure
#End Region
	End Class
End Namespace
