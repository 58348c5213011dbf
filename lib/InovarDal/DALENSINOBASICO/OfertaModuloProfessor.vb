Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_OfertaModuloProfessor table.
	''' </summary>
	<Serializable()> _
	Public Partial Class OfertaModuloProfessor
		Inherits ActiveRecord(Of OfertaModuloProfessor)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. The schema must exist before SetDefaults runs, and
		''' MarkNew makes a later save insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults True, ForceDefaults replaces the SetDefaults step. With False,
		''' no defaults are applied at all, but the record is still marked new.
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
		''' Loads one row by PK_OfertaModuloProfessor. The schema and defaults are prepared first,
		''' and LoadByKey then reads the row into this instance.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column. Pass a Columns constant, such as Columns.Fk_Professor, so the
		''' name matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared setup that every constructor runs before anything else. Repeated calls are cheap
		''' because GetTableSchema checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' If BaseSchema has not been built yet, this builds it. That makes the schema available to
		''' shared callers without creating an instance.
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
		''' Runs its body only once. It adds seven columns in this order: PK_OfertaModuloProfessor,
		''' Activo, Fim, FK_OfertaTurnoModulo, FK_Professor, FK_ProfessorSubstitui and Inicio. The
		''' typed column properties use indices 0 to 6 in that same order. The result becomes
		''' BaseSchema and is registered with the SubSonicProviderEnsinoBasico provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_OfertaModuloProfessor", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-incremented, non-nullable primary key, filled in by the database on insert.
				Dim colvarPk_OfertaModuloProfessor As New TableSchema.TableColumn(schema)
				colvarPk_OfertaModuloProfessor.ColumnName = "PK_OfertaModuloProfessor"
				colvarPk_OfertaModuloProfessor.DataType = DbType.Int32
				colvarPk_OfertaModuloProfessor.MaxLength = 0
				colvarPk_OfertaModuloProfessor.AutoIncrement = True
				colvarPk_OfertaModuloProfessor.IsNullable = False
				colvarPk_OfertaModuloProfessor.IsPrimaryKey = True
				colvarPk_OfertaModuloProfessor.IsForeignKey = False
				colvarPk_OfertaModuloProfessor.IsReadOnly = False
				schema.Columns.Add(colvarPk_OfertaModuloProfessor)

				' Boolean column that allows NULL, so it has three states in storage even though
				' the Activo property exposes only two.
				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				' Fim and Inicio are nullable DateTime columns. Their properties map NULL to 1
				' January 1900.
				Dim colvarFim As New TableSchema.TableColumn(schema)
				colvarFim.ColumnName = "Fim"
				colvarFim.DataType = DbType.DateTime
				colvarFim.MaxLength = 0
				colvarFim.AutoIncrement = False
				colvarFim.IsNullable = True
				colvarFim.IsPrimaryKey = False
				colvarFim.IsForeignKey = False
				colvarFim.IsReadOnly = False
				schema.Columns.Add(colvarFim)

				Dim colvarFk_OfertaTurnoModulo As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurnoModulo.ColumnName = "FK_OfertaTurnoModulo"
				colvarFk_OfertaTurnoModulo.DataType = DbType.Int32
				colvarFk_OfertaTurnoModulo.MaxLength = 0
				colvarFk_OfertaTurnoModulo.AutoIncrement = False
				colvarFk_OfertaTurnoModulo.IsNullable = True
				colvarFk_OfertaTurnoModulo.IsPrimaryKey = False
				colvarFk_OfertaTurnoModulo.IsForeignKey = False
				colvarFk_OfertaTurnoModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurnoModulo)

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

				Dim colvarFk_ProfessorSubstitui As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSubstitui.ColumnName = "FK_ProfessorSubstitui"
				colvarFk_ProfessorSubstitui.DataType = DbType.Int32
				colvarFk_ProfessorSubstitui.MaxLength = 0
				colvarFk_ProfessorSubstitui.AutoIncrement = False
				colvarFk_ProfessorSubstitui.IsNullable = True
				colvarFk_ProfessorSubstitui.IsPrimaryKey = False
				colvarFk_ProfessorSubstitui.IsForeignKey = False
				colvarFk_ProfessorSubstitui.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorSubstitui)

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

				' Stored in BaseSchema first, which the Schema property checks, and then
				' registered with the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_OfertaModuloProfessor", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a Query bound to this table. Going through Schema ensures the table definition
		''' has been created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_OfertaModuloProfessor")> _
		Public Property Pk_OfertaModuloProfessor() As Integer
			Get
				' Non-nullable read, consistent with the key column being declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_OfertaModuloProfessor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_OfertaModuloProfessor, value)
			End Set
		End Property

		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				' A NULL reads as False, the same as a stored False. ActivoHasValue tells the two
				' apart. Under XML serialization a NULL is written as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to NULL. True stores False only when the column is NULL, so an
		''' existing True or False is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fim")> _
		Public Property Fim() As DateTime
			Get
				' A NULL end date reads as 1 January 1900. Code comparing Fim with real dates
				' should check FimHasValue first, or a missing end will look like a date long
				' past.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Fim, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 1 January 1900 as an actual value. After that,
		''' FimHasValue stays True even though the date is the same one shown for NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property FimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim)
				If Not value Then
					SetColumnValue(Columns.Fim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_OfertaTurnoModulo")> _
		Public Property Fk_OfertaTurnoModulo() As Integer
			Get
				' A NULL reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurnoModulo, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL, and True fills a NULL with 0. Any existing value is left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurnoModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurnoModulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' A NULL FK_Professor reads as 0; use Fk_ProfessorHasValue to detect NULL.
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

		''' <summary>
		''' Same pattern: False writes NULL, and True writes 0 only over a NULL.
		''' </summary>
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

		<XmlAttribute("Fk_ProfessorSubstitui")> _
		Public Property Fk_ProfessorSubstitui() As Integer
			Get
				' A NULL reads as 0, so a record with no value here cannot be told from one
				' holding 0 without Fk_ProfessorSubstituiHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubstitui)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSubstitui, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column. True sets 0 only when it was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorSubstituiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubstitui) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubstitui)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSubstitui, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSubstitui, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Inicio")> _
		Public Property Inicio() As DateTime
			Get
				' A NULL start date reads as 1 January 1900, the same default as Fim.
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

		''' <summary>
		''' For example, Inicio NULL with InicioHasValue set True stores 1 January 1900. Setting it
		''' False afterwards writes NULL again.
		''' </summary>
		<XmlIgnore()> _
		Public Property InicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If Not value Then
					SetColumnValue(Columns.Inicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Inicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_OfertaModuloProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is Fim because Activo was added before it. Keep these indices in step with the
		''' Add order.
		''' </summary>
		Public Shared ReadOnly Property FimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSubstituiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6, the last of the seven columns added.
		''' </summary>
		Public Shared ReadOnly Property InicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each constant must match a ColumnName from GetTableSchema exactly. The properties pass
		''' these strings to GetColumnValue and SetColumnValue, and LoadByParam callers can use them
		''' too.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_OfertaModuloProfessor As String = "PK_OfertaModuloProfessor"
			Public Shared Activo As String = "Activo"
			Public Shared Fim As String = "Fim"
			Public Shared Fk_OfertaTurnoModulo As String = "FK_OfertaTurnoModulo"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_ProfessorSubstitui As String = "FK_ProfessorSubstitui"
			Public Shared Inicio As String = "Inicio"
		End Structure
#End Region
	End Class
End Namespace
