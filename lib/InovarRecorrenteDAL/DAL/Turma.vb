Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Turma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Turma
		Inherits ActiveRecord(Of Turma)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema, applies column defaults, then marks the record as new so it is
		''' treated as an unsaved row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False skips defaults entirely, so every nullable column, including the three foreign
		''' keys, starts unset. True runs ForceDefaults instead of SetDefaults. The record is marked
		''' new either way.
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
		''' Loads the row whose PK_Turma equals keyID. MarkNew is not called, so the record's state
		''' comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name from Columns, for example Columns.Fk_Ano,
		''' which holds the upper-case FK_Ano.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property call this; the initialisation guard makes
		''' repeated calls harmless.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema, so CreateQuery and the typed column accessors can be used
		''' without constructing a Turma first.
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
			' Executes once per class. Afterwards, IsSchemaInitialized short-circuits and
			' BaseSchema is reused.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_Turma", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Ten columns are added in a fixed order, from PK_Turma at index 0 to
				' NumeroOfertaCurso at index 9. Each typed column accessor below hard-codes one of
				' these positions, so inserting or reordering a block here shifts every accessor
				' after it.
				Dim colvarPk_Turma As New TableSchema.TableColumn(schema)
				colvarPk_Turma.ColumnName = "PK_Turma"
				colvarPk_Turma.DataType = DbType.Int32
				colvarPk_Turma.MaxLength = 0
				colvarPk_Turma.AutoIncrement = True
				colvarPk_Turma.IsNullable = False
				colvarPk_Turma.IsPrimaryKey = True
				colvarPk_Turma.IsForeignKey = False
				colvarPk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarPk_Turma)

				' Every column after the key is nullable. For Int32, Boolean and DateTime columns,
				' the properties below therefore read through Nullable(Of T) and add a matching
				' HasValue property.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				Dim colvarDTDiaSemanaAtende As New TableSchema.TableColumn(schema)
				colvarDTDiaSemanaAtende.ColumnName = "DTDiaSemanaAtende"
				colvarDTDiaSemanaAtende.DataType = DbType.Int32
				colvarDTDiaSemanaAtende.MaxLength = 0
				colvarDTDiaSemanaAtende.AutoIncrement = False
				colvarDTDiaSemanaAtende.IsNullable = True
				colvarDTDiaSemanaAtende.IsPrimaryKey = False
				colvarDTDiaSemanaAtende.IsForeignKey = False
				colvarDTDiaSemanaAtende.IsReadOnly = False
				schema.Columns.Add(colvarDTDiaSemanaAtende)

				Dim colvarExportarMISI As New TableSchema.TableColumn(schema)
				colvarExportarMISI.ColumnName = "ExportarMISI"
				colvarExportarMISI.DataType = DbType.Boolean
				colvarExportarMISI.MaxLength = 0
				colvarExportarMISI.AutoIncrement = False
				colvarExportarMISI.IsNullable = True
				colvarExportarMISI.IsPrimaryKey = False
				colvarExportarMISI.IsForeignKey = False
				colvarExportarMISI.IsReadOnly = False
				schema.Columns.Add(colvarExportarMISI)

				' This is the first of three foreign-key columns. Only these three set
				' ForeignKeyTableName, naming M_Ano, M_ProfessorDirectorTurma and
				' D_AnoLectivoTempoLectivo respectively.
				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = True
				colvarFk_Ano.IsReadOnly = False
				colvarFk_Ano.ForeignKeyTableName = "M_Ano"
				schema.Columns.Add(colvarFk_Ano)

				Dim colvarFk_ProfessorDirectorTurma As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorDirectorTurma.ColumnName = "FK_ProfessorDirectorTurma"
				colvarFk_ProfessorDirectorTurma.DataType = DbType.Int32
				colvarFk_ProfessorDirectorTurma.MaxLength = 0
				colvarFk_ProfessorDirectorTurma.AutoIncrement = False
				colvarFk_ProfessorDirectorTurma.IsNullable = True
				colvarFk_ProfessorDirectorTurma.IsPrimaryKey = False
				colvarFk_ProfessorDirectorTurma.IsForeignKey = True
				colvarFk_ProfessorDirectorTurma.IsReadOnly = False
				colvarFk_ProfessorDirectorTurma.ForeignKeyTableName = "M_ProfessorDirectorTurma"
				schema.Columns.Add(colvarFk_ProfessorDirectorTurma)

				Dim colvarFk_TempoLectivoDTTempoAtende As New TableSchema.TableColumn(schema)
				colvarFk_TempoLectivoDTTempoAtende.ColumnName = "FK_TempoLectivoDTTempoAtende"
				colvarFk_TempoLectivoDTTempoAtende.DataType = DbType.Int32
				colvarFk_TempoLectivoDTTempoAtende.MaxLength = 0
				colvarFk_TempoLectivoDTTempoAtende.AutoIncrement = False
				colvarFk_TempoLectivoDTTempoAtende.IsNullable = True
				colvarFk_TempoLectivoDTTempoAtende.IsPrimaryKey = False
				colvarFk_TempoLectivoDTTempoAtende.IsForeignKey = True
				colvarFk_TempoLectivoDTTempoAtende.IsReadOnly = False
				colvarFk_TempoLectivoDTTempoAtende.ForeignKeyTableName = "D_AnoLectivoTempoLectivo"
				schema.Columns.Add(colvarFk_TempoLectivoDTTempoAtende)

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

				Dim colvarNumeroOfertaCurso As New TableSchema.TableColumn(schema)
				colvarNumeroOfertaCurso.ColumnName = "NumeroOfertaCurso"
				colvarNumeroOfertaCurso.DataType = DbType.Int32
				colvarNumeroOfertaCurso.MaxLength = 0
				colvarNumeroOfertaCurso.AutoIncrement = False
				colvarNumeroOfertaCurso.IsNullable = True
				colvarNumeroOfertaCurso.IsPrimaryKey = False
				colvarNumeroOfertaCurso.IsForeignKey = False
				colvarNumeroOfertaCurso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroOfertaCurso)

				' Publishes the schema on the class and in the named provider's registry under
				' M_Turma, the same name passed to the table constructor.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("M_Turma", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over M_Turma for each call, bound to the lazily built schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key column is auto-increment and non-nullable, so it is read directly as Integer,
		''' without the null handling used by the other numeric properties.
		''' </summary>
		<XmlAttribute("Pk_Turma")> _
		Public Property Pk_Turma() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Turma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' Returns 0 when the column is null. A stored 0 and a missing year are indistinguishable
		''' here, so callers that care must check AnoLectivoHasValue.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Getter: reports whether AnoLectivo is non-null. Setter: False writes Nothing, clearing
		''' the value. True writes 0 only if the column is currently null, so with AnoLectivo at 7,
		''' setting True leaves it at 7, while with it null it becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A plain nullable string, so null is returned as Nothing and needs no HasValue companion.
		''' </summary>
		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as AnoLectivo. Check DTDiaSemanaAtendeHasValue before treating 0
		''' as a real value.
		''' </summary>
		<XmlAttribute("DTDiaSemanaAtende")> _
		Public Property DTDiaSemanaAtende() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DTDiaSemanaAtende)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DTDiaSemanaAtende, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null. True fills in 0 only when it is null and otherwise
		''' keeps the current number.
		''' </summary>
		<XmlIgnore()> _
		Public Property DTDiaSemanaAtendeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DTDiaSemanaAtende) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DTDiaSemanaAtende)
				If Not value Then
					SetColumnValue(Columns.DTDiaSemanaAtende, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DTDiaSemanaAtende, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as False, so an unset flag and an explicit False look alike unless
		''' ExportarMISIHasValue is checked.
		''' </summary>
		<XmlAttribute("ExportarMISI")> _
		Public Property ExportarMISI() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMISI)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportarMISI, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False rather than True, which only makes the value
		''' non-null. An existing True or False is left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property ExportarMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMISI)
				If Not value Then
					SetColumnValue(Columns.ExportarMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportarMISI, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 when no M_Ano reference is stored. Fk_AnoHasValue separates that case from a
		''' stored key of 0.
		''' </summary>
		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		''' <summary>
		''' Setting False is the way to store a null foreign key, because assigning Fk_Ano always
		''' writes an integer. Setting True on a null column writes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 for a null reference to M_ProfessorDirectorTurma.
		''' </summary>
		<XmlAttribute("Fk_ProfessorDirectorTurma")> _
		Public Property Fk_ProfessorDirectorTurma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDirectorTurma, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True stores 0 only if the column is null and keeps any existing key.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorDirectorTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDirectorTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorDirectorTurma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 when the reference to D_AnoLectivoTempoLectivo is null.
		''' </summary>
		<XmlAttribute("Fk_TempoLectivoDTTempoAtende")> _
		Public Property Fk_TempoLectivoDTTempoAtende() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoDTTempoAtende)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TempoLectivoDTTempoAtende, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rules as the other HasValue setters: False clears the column, and True
		''' writes 0 only over a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TempoLectivoDTTempoAtendeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoDTTempoAtende) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoDTTempoAtende)
				If Not value Then
					SetColumnValue(Columns.Fk_TempoLectivoDTTempoAtende, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TempoLectivoDTTempoAtende, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column returns a fixed sentinel DateTime built in this getter rather than
		''' DateTime.MinValue. Comparisons against that sentinel can mistake it for a real
		''' timestamp, so check ModifiedOnHasValue first.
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
		''' Setting True on a null column stores the same sentinel DateTime that the getter returns
		''' for null. An existing timestamp is left as is.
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
		''' Null reads as 0, as with the other nullable integers in this class.
		''' </summary>
		<XmlAttribute("NumeroOfertaCurso")> _
		Public Property NumeroOfertaCurso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOfertaCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroOfertaCurso, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 0 only when the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroOfertaCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOfertaCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOfertaCurso)
				If Not value Then
					SetColumnValue(Columns.NumeroOfertaCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroOfertaCurso, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each accessor here returns the schema column at a hard-coded index matching its position
		''' in GetTableSchema; this one returns index 0, the key.
		''' </summary>
		Public Shared ReadOnly Property Pk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DTDiaSemanaAtendeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is ExportarMISI, the only Boolean column, added fifth.
		''' </summary>
		Public Shared ReadOnly Property ExportarMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TempoLectivoDTTempoAtendeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is ModifiedOn, added ninth and just before NumeroOfertaCurso at index 9.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroOfertaCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only because VB requires a Structure to declare at least one instance member.
		''' The shared strings are the exact database column names used by GetColumnValue,
		''' SetColumnValue and LoadByParam.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Turma As String = "PK_Turma"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Designacao As String = "Designacao"
			Public Shared DTDiaSemanaAtende As String = "DTDiaSemanaAtende"
			Public Shared ExportarMISI As String = "ExportarMISI"
			''' <summary>
			''' The field is spelled Fk_ but the value carries the column's upper-case FK_ prefix.
			''' Use this string, not the property name, whenever a column name is required.
			''' </summary>
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_ProfessorDirectorTurma As String = "FK_ProfessorDirectorTurma"
			Public Shared Fk_TempoLectivoDTTempoAtende As String = "FK_TempoLectivoDTTempoAtende"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NumeroOfertaCurso As String = "NumeroOfertaCurso"
		End Structure
#End Region
	End Class
End Namespace
