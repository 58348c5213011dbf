Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSinteseIntercalar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSinteseIntercalar
		Inherits ActiveRecord(Of ProfessorSinteseIntercalar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is readied first, then SetDefaults runs, then
		''' MarkNew, so that saving the record inserts a new P_ProfessorSinteseIntercalar row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False gives a new record with no defaults applied at all. Passing True applies
		''' ForceDefaults in place of SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper over the base SetDefaults, used by three of the four constructors; the
		''' Boolean constructor skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_ProfessorSinteseIntercalar equals keyID. Defaults are set before
		''' the load, so loaded values replace them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one non-key column, for example Columns.Fk_LinhaMatricula with an Integer
		''' value. Take the column name from the Columns structure so it matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor starts here, so the column list exists before defaults are set or a
		''' row is loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, so CreateQuery and the typed column properties can be used
		''' without creating an instance.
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
		''' The build runs only while IsSchemaInitialized is false. It fills a local table and
		''' assigns BaseSchema only after all twelve columns are added.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProfessorSinteseIntercalar", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order fixes the typed column indexes: PK at 0,
				' FK_SinteseIntercalarMomento at 1, FK_LinhaMatricula at 2, Dificuldade at 3,
				' Estrategia at 4, Observacoes at 5, then the audit columns at 6 to 11. This table
				' has one more column than P_ProfessorSinteseFaltaIntercalar, so its audit indexes
				' are one higher.
				Dim colvarPk_ProfessorSinteseIntercalar As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorSinteseIntercalar.ColumnName = "PK_ProfessorSinteseIntercalar"
				colvarPk_ProfessorSinteseIntercalar.DataType = DbType.Int32
				colvarPk_ProfessorSinteseIntercalar.MaxLength = 0
				' Identity key, not nullable and marked AutoIncrement, so the database is expected
				' to supply it on insert. The FK_ProfessorSinteseIntercalar column of
				' P_ProfessorSinteseFaltaIntercalar is named after this key.
				colvarPk_ProfessorSinteseIntercalar.AutoIncrement = True
				colvarPk_ProfessorSinteseIntercalar.IsNullable = False
				colvarPk_ProfessorSinteseIntercalar.IsPrimaryKey = True
				colvarPk_ProfessorSinteseIntercalar.IsForeignKey = False
				colvarPk_ProfessorSinteseIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSinteseIntercalar)

				' Despite the FK_ prefix, this column is text of up to 50 characters. Its property
				' is a plain String with no HasValue companion.
				Dim colvarFk_SinteseIntercalarMomento As New TableSchema.TableColumn(schema)
				colvarFk_SinteseIntercalarMomento.ColumnName = "FK_SinteseIntercalarMomento"
				colvarFk_SinteseIntercalarMomento.DataType = DbType.String
				colvarFk_SinteseIntercalarMomento.MaxLength = 50
				colvarFk_SinteseIntercalarMomento.AutoIncrement = False
				colvarFk_SinteseIntercalarMomento.IsNullable = True
				colvarFk_SinteseIntercalarMomento.IsPrimaryKey = False
				colvarFk_SinteseIntercalarMomento.IsForeignKey = False
				colvarFk_SinteseIntercalarMomento.IsReadOnly = False
				schema.Columns.Add(colvarFk_SinteseIntercalarMomento)

				' Nullable integer column. Its property maps null to 0 and has a HasValue flag to
				' tell the two apart.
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

				' Dificuldade, Estrategia and Observacoes are nullable text columns with MaxLength
				' 0 in this schema, and each record holds one value of each.
				Dim colvarDificuldade As New TableSchema.TableColumn(schema)
				colvarDificuldade.ColumnName = "Dificuldade"
				colvarDificuldade.DataType = DbType.String
				colvarDificuldade.MaxLength = 0
				colvarDificuldade.AutoIncrement = False
				colvarDificuldade.IsNullable = True
				colvarDificuldade.IsPrimaryKey = False
				colvarDificuldade.IsForeignKey = False
				colvarDificuldade.IsReadOnly = False
				schema.Columns.Add(colvarDificuldade)

				Dim colvarEstrategia As New TableSchema.TableColumn(schema)
				colvarEstrategia.ColumnName = "Estrategia"
				colvarEstrategia.DataType = DbType.String
				colvarEstrategia.MaxLength = 0
				colvarEstrategia.AutoIncrement = False
				colvarEstrategia.IsNullable = True
				colvarEstrategia.IsPrimaryKey = False
				colvarEstrategia.IsForeignKey = False
				colvarEstrategia.IsReadOnly = False
				schema.Columns.Add(colvarEstrategia)

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 250
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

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

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 250
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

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

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 250
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' BaseSchema is set only once all twelve columns are in place. The same table is
				' then registered with the SubSonicProvider provider under its table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("P_ProfessorSinteseIntercalar", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema, so calling this before any instance exists still builds the table
		''' definition first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is not nullable, so it is read directly as an Integer.
		''' </summary>
		<XmlAttribute("Pk_ProfessorSinteseIntercalar")> _
		Public Property Pk_ProfessorSinteseIntercalar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSinteseIntercalar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSinteseIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' Text column with no fallback: a null is not mapped to any default value, unlike the
		''' Integer and date columns.
		''' </summary>
		<XmlAttribute("Fk_SinteseIntercalarMomento")> _
		Public Property Fk_SinteseIntercalarMomento() As String
			Get
				Return GetColumnValue(Of String)(Columns.Fk_SinteseIntercalarMomento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Fk_SinteseIntercalarMomento, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_LinhaMatricula reads as 0. Setting any Integer stores a non-null value, so
		''' clearing the column takes Fk_LinhaMatriculaHasValue = False.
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

		''' <summary>
		''' Not serialized to XML. Writing False stores null. Writing True stores 0 only if the
		''' column is null, so a stored 42 stays 42.
		''' </summary>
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
		''' Text columns pass GetColumnValue's result through unchanged; there is no fallback or
		''' HasValue flag for them.
		''' </summary>
		<XmlAttribute("Dificuldade")> _
		Public Property Dificuldade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Dificuldade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Dificuldade, value)
			End Set
		End Property

		<XmlAttribute("Estrategia")> _
		Public Property Estrategia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Estrategia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Estrategia, value)
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		''' <summary>
		''' Null dates read as 1 January 1900, the same date CreatedOnHasValue = True stores into a
		''' null column. Because the XML attribute comes from this getter, a null date is serialized
		''' as that date and is read back as a non-null value.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Separates a real null from the 1 January 1900 fallback that CreatedOn returns for one.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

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
		''' No code in this class sets DeletedOn or DeletedBy or excludes rows by them; they are
		''' ordinary nullable columns.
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

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookups into Schema.Columns. Each index must follow the Add order in
		''' GetTableSchema, with index 0 being the primary key.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorSinteseIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SinteseIntercalarMomentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DificuldadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EstrategiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Observacoes sits at index 5, after Dificuldade at 3 and Estrategia at 4.
		''' </summary>
		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' DeletedBy is the twelfth and last column, at index 11.
		''' </summary>
		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings used by every property accessor and by callers of LoadByParam. Each
		''' must equal a ColumnName added in GetTableSchema. The strings keep the database's PK_ and
		''' FK_ spelling, while the property names use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to have at least one instance member. All the
			''' names here are Shared, so this field satisfies that rule.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorSinteseIntercalar As String = "PK_ProfessorSinteseIntercalar"
			Public Shared Fk_SinteseIntercalarMomento As String = "FK_SinteseIntercalarMomento"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
			Public Shared Dificuldade As String = "Dificuldade"
			Public Shared Estrategia As String = "Estrategia"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
