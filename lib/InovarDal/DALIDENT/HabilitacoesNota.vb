Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacoesNotas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacoesNota
		Inherits ActiveRecord(Of HabilitacoesNota)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record in three steps: build the shared table definition, apply the
		''' base-class defaults, then call MarkNew so a later save inserts a row. Every constructor
		''' calls SetSQLProps first, so column metadata is always in place before any other step
		''' touches the record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls SetDefaults. Passing True runs ForceDefaults in its place;
		''' passing False applies no defaults at all. In both cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so the three constructors that apply defaults all share one call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Applies defaults, then loads an existing row through LoadByKey using the primary key
		''' value. MarkNew is not called here, unlike the two constructors that create records.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column and value. Take the name from the Columns structure, for example
		''' Columns.Fk_Habilitacoes, which holds "FK_Habilitacoes", so that it matches a column
		''' registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' This shared entry point is used by every constructor and by the Schema getter. It only
		''' delegates, and after the first build the IsSchemaInitialized guard turns further calls
		''' into no-ops.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the shared table definition and builds it on first access when BaseSchema is
		''' still Nothing. The typed column accessors and CreateQuery read through here, so they
		''' work before any instance exists.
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
		''' Builds the definition of dbo.D_HabilitacoesNotas once, for the provider named
		''' "SubSonicProviderIdentificacao". Columns are added in a fixed order, 0 through 9. The
		''' typed column properties below look columns up by that position, so inserting or
		''' reordering an Add call shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_HabilitacoesNotas", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Only the key is non-nullable and auto-incremented, so a new record leaves its
				' value to the database. All nine other columns are declared nullable, which is
				' why their properties come with HasValue companions.
				Dim colvarPk_HabilitacoesNotas As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacoesNotas.ColumnName = "PK_HabilitacoesNotas"
				colvarPk_HabilitacoesNotas.DataType = DbType.Int32
				colvarPk_HabilitacoesNotas.MaxLength = 0
				colvarPk_HabilitacoesNotas.AutoIncrement = True
				colvarPk_HabilitacoesNotas.IsNullable = False
				colvarPk_HabilitacoesNotas.IsPrimaryKey = True
				colvarPk_HabilitacoesNotas.IsForeignKey = False
				colvarPk_HabilitacoesNotas.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacoesNotas)

				Dim colvarDisciplina As New TableSchema.TableColumn(schema)
				colvarDisciplina.ColumnName = "Disciplina"
				colvarDisciplina.DataType = DbType.String
				colvarDisciplina.MaxLength = 0
				colvarDisciplina.AutoIncrement = False
				colvarDisciplina.IsNullable = True
				colvarDisciplina.IsPrimaryKey = False
				colvarDisciplina.IsForeignKey = False
				colvarDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarDisciplina)

				' Both integer foreign keys record only the name of the referenced table:
				' D_Disciplina here and D_Habilitacoes in the next block. No column on the other
				' side is named.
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

				Dim colvarFk_Habilitacoes As New TableSchema.TableColumn(schema)
				colvarFk_Habilitacoes.ColumnName = "FK_Habilitacoes"
				colvarFk_Habilitacoes.DataType = DbType.Int32
				colvarFk_Habilitacoes.MaxLength = 0
				colvarFk_Habilitacoes.AutoIncrement = False
				colvarFk_Habilitacoes.IsNullable = True
				colvarFk_Habilitacoes.IsPrimaryKey = False
				colvarFk_Habilitacoes.IsForeignKey = True
				colvarFk_Habilitacoes.IsReadOnly = False
				colvarFk_Habilitacoes.ForeignKeyTableName = "D_Habilitacoes"
				schema.Columns.Add(colvarFk_Habilitacoes)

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

				' Nota is stored as a Double, while the next column, NotaExame, is a String. The
				' two are therefore read and written through different property types.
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

				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Int32
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				' BaseSchema is assigned before the table is registered with the provider under
				' the same table name. From this point the Schema getter's Nothing check no longer
				' triggers a rebuild.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacoesNotas", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query on this table. Going through Schema guarantees the definition is built
		''' before the Query is constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, without the Nullable wrapping used by the other
		''' numeric columns, because the schema declares it non-nullable.
		''' </summary>
		<XmlAttribute("Pk_HabilitacoesNotas")> _
		Public Property Pk_HabilitacoesNotas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesNotas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacoesNotas, value)
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue companion, because the string value itself can carry the
		''' absence of data.
		''' </summary>
		<XmlAttribute("Disciplina")> _
		Public Property Disciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.Disciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Disciplina, value)
			End Set
		End Property

		''' <summary>
		''' Reads the column as Nullable(Of Integer) and maps null to 0. A missing foreign key and a
		''' stored 0 therefore look the same here; use Fk_DisciplinaHasValue to tell them apart. The
		''' setter always writes a value, so it cannot clear the column.
		''' </summary>
		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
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

		''' <summary>
		''' Marked XmlIgnore, so only the value property is serialized. Setting False writes null.
		''' Setting True writes 0 only when the column is currently null and otherwise keeps the
		''' stored value. Example: the column holds 7; setting True leaves 7; setting False makes it
		''' null, and Fk_Disciplina then reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same null-to-0 mapping for the link to D_Habilitacoes. The XML attribute is
		''' taken from this getter, so a null foreign key serializes as 0.
		''' </summary>
		<XmlAttribute("Fk_Habilitacoes")> _
		Public Property Fk_Habilitacoes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Habilitacoes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_HabilitacoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes)
				If Not value Then
					SetColumnValue(Columns.Fk_Habilitacoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Habilitacoes, 0)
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

		''' <summary>
		''' A null date reads as 1 January 1900, not DateTime.MinValue. A stored 1900-01-01 cannot
		''' be told from a missing value through this getter, so test ModifiedOnHasValue instead.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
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

		''' <summary>
		''' Switching this on over a null column stores that same 1900-01-01 date. The ModifiedOn
		''' getter returns the same result as before; only the HasValue flag changes.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null value maps to 0.0. A stored 0 and a missing value can be told apart only through
		''' NotaHasValue.
		''' </summary>
		<XmlAttribute("Nota")> _
		Public Property Nota() As Double
			Get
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
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Nota)
				If Not value Then
					SetColumnValue(Columns.Nota, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Unlike Nota, this column is a String in both the schema and the property, so no numeric
		''' conversion happens on read or write.
		''' </summary>
		<XmlAttribute("NotaExame")> _
		Public Property NotaExame() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaExame)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaExame, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. The companion below decides whether a 0 is actually stored or the
		''' column is absent.
		''' </summary>
		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False, so callers that use only this property cannot tell an unset flag
		''' from an explicit False.
		''' </summary>
		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		''' <summary>
		''' Switching this on over a null column stores False, the same value the getter was already
		''' reporting.
		''' </summary>
		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column accessor looks the column up by position, not by name. Index 0 matches
		''' the first Add call in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacoesNotasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_HabilitacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NotaExameColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the last of the ten columns added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings, used by every getter and setter. Some
		''' differ from the property names in case; for example, Pk_HabilitacoesNotas holds
		''' "PK_HabilitacoesNotas". Always pass these fields rather than retyping names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. This field fills
			''' that role, since every other member is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HabilitacoesNotas As String = "PK_HabilitacoesNotas"
			Public Shared Disciplina As String = "Disciplina"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Habilitacoes As String = "FK_Habilitacoes"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared Nota As String = "Nota"
			Public Shared NotaExame As String = "NotaExame"
			Public Shared Ordem As String = "Ordem"
			Public Shared RegistoManual As String = "RegistoManual"
		End Structure
#End Region
	End Class
End Namespace
