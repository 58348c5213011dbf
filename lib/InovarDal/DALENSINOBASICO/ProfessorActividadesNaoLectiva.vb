Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorActividadesNaoLectivas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorActividadesNaoLectiva
		Inherits ActiveRecord(Of ProfessorActividadesNaoLectiva)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Runs the schema setup first so the table definition exists before SetDefaults, and only
		''' then calls MarkNew; an instance built this way holds no loaded row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults: with True it
		''' applies ForceDefaults, and with False no defaults are applied before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' This is a wrapper so the loading constructors apply the same defaults as the
		''' parameterless one before any row values replace them.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' This loads an existing row through LoadByKey, matched against the primary key column
		''' PK_ProfessorActividadeNaoLectiva, instead of calling MarkNew; defaults are set first so
		''' that LoadByKey can overwrite them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' This loads by one column instead of the key. The columnName should be one of the strings
		''' in the Columns structure, for example Columns.Fk_Professor, so that it matches a
		''' ColumnName registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' It is shared and is called by every constructor and by the Schema property, so whichever
		''' runs first triggers the one-time schema build in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The schema is built lazily: if BaseSchema is still Nothing, SetSQLProps builds it, so
		''' shared callers such as CreateQuery and the typed column properties work even before any
		''' instance is constructed.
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
		''' Builds the table definition only while IsSchemaInitialized is False. The order of
		''' schema.Columns.Add calls fixes the positions 0 to 9 that the typed column properties
		''' read, so inserting or reordering columns here shifts those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must equal the one used in the AddSchema call at the end
				' of this method, or the schema is registered with a different provider than the
				' one it was built from.
				Dim schema As New TableSchema.Table("P_ProfessorActividadesNaoLectivas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ProfessorActividadeNaoLectiva As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorActividadeNaoLectiva.ColumnName = "PK_ProfessorActividadeNaoLectiva"
				colvarPk_ProfessorActividadeNaoLectiva.DataType = DbType.Int32
				colvarPk_ProfessorActividadeNaoLectiva.MaxLength = 0
				colvarPk_ProfessorActividadeNaoLectiva.AutoIncrement = True
				colvarPk_ProfessorActividadeNaoLectiva.IsNullable = False
				' This is the only primary key column and is flagged AutoIncrement. It is also the
				' only column marked IsNullable False, which is why its property reads a plain
				' Integer with no HasValue companion.
				colvarPk_ProfessorActividadeNaoLectiva.IsPrimaryKey = True
				colvarPk_ProfessorActividadeNaoLectiva.IsForeignKey = False
				colvarPk_ProfessorActividadeNaoLectiva.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorActividadeNaoLectiva)

				' This is the only string column. Its property has no HasValue companion and no
				' substitute value, so its getter returns whatever GetColumnValue yields for a
				' null.
				Dim colvarAlunosInscritos As New TableSchema.TableColumn(schema)
				colvarAlunosInscritos.ColumnName = "AlunosInscritos"
				colvarAlunosInscritos.DataType = DbType.String
				colvarAlunosInscritos.MaxLength = 0
				colvarAlunosInscritos.AutoIncrement = False
				colvarAlunosInscritos.IsNullable = True
				colvarAlunosInscritos.IsPrimaryKey = False
				colvarAlunosInscritos.IsForeignKey = False
				colvarAlunosInscritos.IsReadOnly = False
				schema.Columns.Add(colvarAlunosInscritos)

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

				Dim colvarAplicacaoOrigem As New TableSchema.TableColumn(schema)
				colvarAplicacaoOrigem.ColumnName = "AplicacaoOrigem"
				colvarAplicacaoOrigem.DataType = DbType.Int32
				colvarAplicacaoOrigem.MaxLength = 0
				colvarAplicacaoOrigem.AutoIncrement = False
				colvarAplicacaoOrigem.IsNullable = True
				colvarAplicacaoOrigem.IsPrimaryKey = False
				colvarAplicacaoOrigem.IsForeignKey = False
				colvarAplicacaoOrigem.IsReadOnly = False
				schema.Columns.Add(colvarAplicacaoOrigem)

				Dim colvarAtividadeAberta As New TableSchema.TableColumn(schema)
				colvarAtividadeAberta.ColumnName = "AtividadeAberta"
				colvarAtividadeAberta.DataType = DbType.Boolean
				colvarAtividadeAberta.MaxLength = 0
				colvarAtividadeAberta.AutoIncrement = False
				colvarAtividadeAberta.IsNullable = True
				colvarAtividadeAberta.IsPrimaryKey = False
				colvarAtividadeAberta.IsForeignKey = False
				colvarAtividadeAberta.IsReadOnly = False
				schema.Columns.Add(colvarAtividadeAberta)

				Dim colvarFk_ActividadeNaoLectiva As New TableSchema.TableColumn(schema)
				colvarFk_ActividadeNaoLectiva.ColumnName = "FK_ActividadeNaoLectiva"
				colvarFk_ActividadeNaoLectiva.DataType = DbType.Int32
				colvarFk_ActividadeNaoLectiva.MaxLength = 0
				colvarFk_ActividadeNaoLectiva.AutoIncrement = False
				colvarFk_ActividadeNaoLectiva.IsNullable = True
				colvarFk_ActividadeNaoLectiva.IsPrimaryKey = False
				' None of the FK_ columns are flagged IsForeignKey, so the schema records no
				' relation for them; they are plain nullable integers to this class.
				colvarFk_ActividadeNaoLectiva.IsForeignKey = False
				colvarFk_ActividadeNaoLectiva.IsReadOnly = False
				schema.Columns.Add(colvarFk_ActividadeNaoLectiva)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = False
				colvarFk_Professor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Professor)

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

				Dim colvarInicio As New TableSchema.TableColumn(schema)
				colvarInicio.ColumnName = "Inicio"
				colvarInicio.DataType = DbType.DateTime
				colvarInicio.MaxLength = 0
				colvarInicio.AutoIncrement = False
				colvarInicio.IsNullable = True
				colvarInicio.IsPrimaryKey = False
				colvarInicio.IsForeignKey = False
				colvarInicio.IsReadOnly = False
				schema.Columns.Add(colvarInicio)

				Dim colvarTermo As New TableSchema.TableColumn(schema)
				colvarTermo.ColumnName = "Termo"
				colvarTermo.DataType = DbType.DateTime
				colvarTermo.MaxLength = 0
				colvarTermo.AutoIncrement = False
				colvarTermo.IsNullable = True
				colvarTermo.IsPrimaryKey = False
				colvarTermo.IsForeignKey = False
				colvarTermo.IsReadOnly = False
				schema.Columns.Add(colvarTermo)

				' BaseSchema is assigned before the provider registration, so the Schema property
				' stops calling SetSQLProps once this line has run.
				BaseSchema = schema
				' This registers the finished schema with the provider under the table name, in
				' the same provider selected when the table object was created above.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorActividadesNaoLectivas", schema)
			End If
		End Sub

		''' <summary>
		''' Each call builds a new Query over the shared schema. Reading Schema guarantees the table
		''' definition exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProfessorActividadeNaoLectiva")> _
		Public Property Pk_ProfessorActividadeNaoLectiva() As Integer
			Get
				' This is read as a non-nullable Integer. That is consistent with IsNullable False
				' on this column, unlike the Nullable reads used by the other integer properties.
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorActividadeNaoLectiva)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorActividadeNaoLectiva, value)
			End Set
		End Property

		<XmlAttribute("AlunosInscritos")> _
		Public Property AlunosInscritos() As String
			Get
				Return GetColumnValue(Of String)(Columns.AlunosInscritos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AlunosInscritos, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A null AnoLectivo reads as 0, so 0 cannot tell "stored 0" from "no value"; use
				' AnoLectivoHasValue for that. For example, a null column makes AnoLectivo return
				' 0 and AnoLectivoHasValue return False.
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
		''' XmlIgnore keeps this flag out of XML serialization, since it is fully derived from the
		''' AnoLectivo column. The same holds for every HasValue property below.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes Nothing to the column. Setting True writes 0 only if the
				' column is currently null, so an existing value is kept. For example, AnoLectivo
				' 2015 stays 2015 when HasValue is set True, while a null becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				' This uses the same null-to-0 rule as AnoLectivo; AplicacaoOrigemHasValue is the
				' only way to tell a null from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AplicacaoOrigem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AtividadeAberta")> _
		Public Property AtividadeAberta() As Boolean
			Get
				' A null AtividadeAberta reads as False, the same as a stored False.
				' AtividadeAbertaHasValue separates the two cases.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AtividadeAberta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AtividadeAberta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AtividadeAbertaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AtividadeAberta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores False, matching what the getter already
				' reported, so the visible value does not change. Only the null state is replaced.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AtividadeAberta)
				If Not value Then
					SetColumnValue(Columns.AtividadeAberta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AtividadeAberta, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ActividadeNaoLectiva")> _
		Public Property Fk_ActividadeNaoLectiva() As Integer
			Get
				' Null reads as 0 here too, so a missing reference and the key value 0 look the
				' same through this property.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ActividadeNaoLectiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ActividadeNaoLectivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' This uses the same rule as the other integer flags: False clears the column to
				' Nothing, and True fills a null with 0 while leaving a set value untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva)
				If Not value Then
					SetColumnValue(Columns.Fk_ActividadeNaoLectiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ActividadeNaoLectiva, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' A null FK_Professor reads as 0. Check Fk_ProfessorHasValue before treating 0 as
				' a real reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A null FK_Turma reads as 0. Fk_TurmaHasValue distinguishes a null column from a
				' stored 0.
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

		<XmlAttribute("Inicio")> _
		Public Property Inicio() As DateTime
			Get
				' A null Inicio reads as 1 January 1900 rather than DateTime.MinValue. Callers
				' comparing dates see that fixed date for a missing value unless they check
				' InicioHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Inicio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property InicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores 1 January 1900, the same date the getter
				' substitutes. The reported value stays the same, but the column is no longer
				' null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If Not value Then
					SetColumnValue(Columns.Inicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Inicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Termo")> _
		Public Property Termo() As DateTime
			Get
				' A null Termo reads as 1 January 1900, the same substitute as Inicio. When both
				' are null, the two dates compare equal.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Termo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Termo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TermoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Termo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears Termo to Nothing. True fills only a null with 1 January 1900, so an
				' existing end date is kept.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Termo)
				If Not value Then
					SetColumnValue(Columns.Termo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Termo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property reads by position, which relies on the Add order in
		''' GetTableSchema. For example, index 5 is FK_ActividadeNaoLectiva because it is the sixth
		''' column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorActividadeNaoLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AlunosInscritosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AtividadeAbertaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ActividadeNaoLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property InicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the last of the ten columns added. Any new column appended in GetTableSchema
		''' would take index 10.
		''' </summary>
		Public Shared ReadOnly Property TermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These shared strings are the keys passed to GetColumnValue and SetColumnValue. Each must
		''' spell the ColumnName exactly as registered in the schema, including the uppercase PK_
		''' and FK_ prefixes, even where the property and XML names use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and every other
			''' member here is Shared, so this field exists only to satisfy that rule.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorActividadeNaoLectiva As String = "PK_ProfessorActividadeNaoLectiva"
			Public Shared AlunosInscritos As String = "AlunosInscritos"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared AtividadeAberta As String = "AtividadeAberta"
			Public Shared Fk_ActividadeNaoLectiva As String = "FK_ActividadeNaoLectiva"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Inicio As String = "Inicio"
			Public Shared Termo As String = "Termo"
		End Structure
#End Region
	End Class
End Namespace
