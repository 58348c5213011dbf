Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_CalendarioReunioesProfissional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CalendarioReunioesProfissional
		Inherits ActiveRecord(Of CalendarioReunioesProfissional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank meeting record. The schema is built before SetDefaults and MarkNew run, and
		''' MarkNew makes a later save perform an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True, and the
		''' record is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single place where the inherited SetDefaults is invoked for the constructors that use
		''' it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the meeting whose PK_CalendarioReunioesProfissional equals keyID. The defaults
		''' applied first are overwritten by the loaded values.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName must be a database column name, for example
		''' Columns.Fk_Turma, which holds FK_Turma.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Ensures the eleven-column schema exists before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so typed column lookups and CreateQuery can be used without
		''' first constructing a record.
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
		''' Defines the columns once and stores them in BaseSchema. The table is also registered
		''' under P_CalendarioReunioesProfissional with the provider. When IsSchemaInitialized is
		''' already True, nothing is rebuilt.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Uses the same provider name as the registration call at the end of this method.
				Dim schema As New TableSchema.Table("P_CalendarioReunioesProfissional", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order fixes the positions: key 0, Data 1, Encerrada 2, the five foreign keys
				' 3 to 7, HoraInicio 8, HoraTermo 9 and ModifiedBy 10. The typed column properties
				' index by these numbers.
				Dim colvarPk_CalendarioReunioesProfissional As New TableSchema.TableColumn(schema)
				colvarPk_CalendarioReunioesProfissional.ColumnName = "PK_CalendarioReunioesProfissional"
				colvarPk_CalendarioReunioesProfissional.DataType = DbType.Int32
				colvarPk_CalendarioReunioesProfissional.MaxLength = 0
				colvarPk_CalendarioReunioesProfissional.AutoIncrement = True
				colvarPk_CalendarioReunioesProfissional.IsNullable = False
				colvarPk_CalendarioReunioesProfissional.IsPrimaryKey = True
				colvarPk_CalendarioReunioesProfissional.IsForeignKey = False
				colvarPk_CalendarioReunioesProfissional.IsReadOnly = False
				schema.Columns.Add(colvarPk_CalendarioReunioesProfissional)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				' The meeting date is the only DateTime column. Its property maps null to
				' 1900-01-01 rather than to a zero value.
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarEncerrada As New TableSchema.TableColumn(schema)
				colvarEncerrada.ColumnName = "Encerrada"
				' A nullable Boolean, so three states exist in storage: true, false and null.
				colvarEncerrada.DataType = DbType.Boolean
				colvarEncerrada.MaxLength = 0
				colvarEncerrada.AutoIncrement = False
				colvarEncerrada.IsNullable = True
				colvarEncerrada.IsPrimaryKey = False
				colvarEncerrada.IsForeignKey = False
				colvarEncerrada.IsReadOnly = False
				schema.Columns.Add(colvarEncerrada)

				Dim colvarFk_CalendarioMomento As New TableSchema.TableColumn(schema)
				colvarFk_CalendarioMomento.ColumnName = "FK_CalendarioMomento"
				colvarFk_CalendarioMomento.DataType = DbType.Int32
				colvarFk_CalendarioMomento.MaxLength = 0
				colvarFk_CalendarioMomento.AutoIncrement = False
				colvarFk_CalendarioMomento.IsNullable = True
				colvarFk_CalendarioMomento.IsPrimaryKey = False
				' Each foreign key below stores an Integer and names only its target table.
				colvarFk_CalendarioMomento.IsForeignKey = True
				colvarFk_CalendarioMomento.IsReadOnly = False
				colvarFk_CalendarioMomento.ForeignKeyTableName = "D_CalendarioMomento"
				schema.Columns.Add(colvarFk_CalendarioMomento)

				Dim colvarFk_ProfessorPresidente As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorPresidente.ColumnName = "FK_ProfessorPresidente"
				colvarFk_ProfessorPresidente.DataType = DbType.Int32
				colvarFk_ProfessorPresidente.MaxLength = 0
				colvarFk_ProfessorPresidente.AutoIncrement = False
				colvarFk_ProfessorPresidente.IsNullable = True
				colvarFk_ProfessorPresidente.IsPrimaryKey = False
				colvarFk_ProfessorPresidente.IsForeignKey = True
				colvarFk_ProfessorPresidente.IsReadOnly = False
				' The presidente and secretario keys point to two separately named tables.
				colvarFk_ProfessorPresidente.ForeignKeyTableName = "D_ProfessorPresidente"
				schema.Columns.Add(colvarFk_ProfessorPresidente)

				Dim colvarFk_ProfessorSecretario As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSecretario.ColumnName = "FK_ProfessorSecretario"
				colvarFk_ProfessorSecretario.DataType = DbType.Int32
				colvarFk_ProfessorSecretario.MaxLength = 0
				colvarFk_ProfessorSecretario.AutoIncrement = False
				colvarFk_ProfessorSecretario.IsNullable = True
				colvarFk_ProfessorSecretario.IsPrimaryKey = False
				colvarFk_ProfessorSecretario.IsForeignKey = True
				colvarFk_ProfessorSecretario.IsReadOnly = False
				colvarFk_ProfessorSecretario.ForeignKeyTableName = "D_ProfessorSecretario"
				schema.Columns.Add(colvarFk_ProfessorSecretario)

				Dim colvarFk_Sala As New TableSchema.TableColumn(schema)
				colvarFk_Sala.ColumnName = "FK_Sala"
				colvarFk_Sala.DataType = DbType.Int32
				colvarFk_Sala.MaxLength = 0
				colvarFk_Sala.AutoIncrement = False
				colvarFk_Sala.IsNullable = True
				colvarFk_Sala.IsPrimaryKey = False
				colvarFk_Sala.IsForeignKey = True
				colvarFk_Sala.IsReadOnly = False
				colvarFk_Sala.ForeignKeyTableName = "H_Sala"
				schema.Columns.Add(colvarFk_Sala)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "D_Turma"
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				' Start and end times are stored as strings, so no time-of-day type or format is
				' enforced by this schema.
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 0
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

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

				' After this line Schema returns the stored table, and the provider can resolve it
				' by name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("P_CalendarioReunioesProfissional", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh Query for this table, initializing the schema if necessary.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CalendarioReunioesProfissional")> _
		Public Property Pk_CalendarioReunioesProfissional() As Integer
			Get
				' Non-nullable key, read as a plain Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_CalendarioReunioesProfissional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CalendarioReunioesProfissional, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null date is returned as 1 January 1900, so a stored 1900-01-01 and a missing
				' date read the same. DataHasValue distinguishes them.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any DateTime assigned is stored, including 1900-01-01; null can be restored only
				' through DataHasValue.
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so a null date serializes as 1900-01-01.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True on a null date stores 1900-01-01, the same placeholder
				' the getter returns. True on an existing date leaves it unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Encerrada")> _
		Public Property Encerrada() As Boolean
			Get
				' A null flag is returned as False, so an unset meeting and one explicitly stored
				' as False read alike.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Stores True or False; neither value puts the column back to null.
				SetColumnValue(Columns.Encerrada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EncerradaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True on a null flag stores False, not True, so setting
				' EncerradaHasValue never marks the meeting as True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrada)
				If Not value Then
					SetColumnValue(Columns.Encerrada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Encerrada, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_CalendarioMomento")> _
		Public Property Fk_CalendarioMomento() As Integer
			Get
				' A null moment key is returned as 0. Fk_CalendarioMomentoHasValue separates 0
				' from null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CalendarioMomento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_CalendarioMomento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CalendarioMomentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CalendarioMomento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other nullable keys: True fills 0 only when null, and False
				' always clears the column.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CalendarioMomento)
				If Not value Then
					SetColumnValue(Columns.Fk_CalendarioMomento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_CalendarioMomento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorPresidente")> _
		Public Property Fk_ProfessorPresidente() As Integer
			Get
				' Returns 0 when no presidente key is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorPresidente)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorPresidente, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorPresidenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorPresidente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null key stores 0, while an existing key such as 5 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorPresidente)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorPresidente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorPresidente, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorSecretario")> _
		Public Property Fk_ProfessorSecretario() As Integer
			Get
				' Returns 0 when no secretario key is stored, the same as a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSecretario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSecretario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorSecretarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSecretario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True stores 0 only when the column is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSecretario)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSecretario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSecretario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Sala")> _
		Public Property Fk_Sala() As Integer
			Get
				' A null room key is returned as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sala, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SalaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Three cases: False stores null, True on null stores 0, and True on a value
				' changes nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If Not value Then
					SetColumnValue(Columns.Fk_Sala, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sala, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A null class key is returned as 0; Fk_TurmaHasValue tells the cases apart.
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
				' Same pattern: only a null column is changed to 0 when the value set is True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' The start time string is returned as stored; a null comes back as Nothing, with
				' no placeholder as Data has.
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				' End time string, with no check against HoraInicio.
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				' Free-text column read directly, with no null mapping.
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CalendarioReunioesProfissionalColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the key. All indexes in this region follow the order of the Add calls
				' in GetTableSchema and must move with it.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EncerradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CalendarioMomentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorPresidenteColumn() As TableSchema.TableColumn
			Get
				' Index 4 is FK_ProfessorPresidente, the second of the five foreign keys, which
				' sit at positions 3 to 7.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSecretarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SalaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				' Index 8 is HoraInicio, the first column after the foreign keys.
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				' Index 10 is ModifiedBy, the last of the eleven columns.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names, used as the keys for column access and as valid LoadByParam
		''' names. Key names use the uppercase PK_ and FK_ prefixes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Instance member required because a Visual Basic structure cannot be declared without
			''' one. Only the shared names carry data.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CalendarioReunioesProfissional As String = "PK_CalendarioReunioesProfissional"
			Public Shared Data As String = "Data"
			Public Shared Encerrada As String = "Encerrada"
			Public Shared Fk_CalendarioMomento As String = "FK_CalendarioMomento"
			Public Shared Fk_ProfessorPresidente As String = "FK_ProfessorPresidente"
			Public Shared Fk_ProfessorSecretario As String = "FK_ProfessorSecretario"
			Public Shared Fk_Sala As String = "FK_Sala"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared ModifiedBy As String = "ModifiedBy"
		End Structure
#End Region
	End Class
End Namespace
