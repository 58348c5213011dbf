Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LogCtrAcessoSigeDetail table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_LogCtrAcessoSigeDetail
		Inherits ActiveRecord(Of D_LogCtrAcessoSigeDetail)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank detail record. The table definition is built or reused first,
		''' SetDefaults then fills the starting values, and MarkNew flags the instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. Passing True applies ForceDefaults, passing False leaves
		''' every column unset, and both paths end with MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Reached only from the constructors that load or start a record with defaults. The
		''' Boolean constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_LogCtrAcessoSigeDetail equals keyID; that is the only column
		''' declared IsPrimaryKey True. Defaults are set before the load, and the instance is not
		''' marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row matched on a single column, for example New
		''' D_LogCtrAcessoSigeDetail(Columns.Idsige, 42). Take the name from the Columns structure,
		''' because it carries the database casing, such as "FK_Pessoal" rather than "Fk_Pessoal".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by Schema, so each path reaches
		''' GetTableSchema before any column value is touched.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the definition when BaseSchema is still Nothing. This lets CreateQuery and the
		''' typed column properties be used without first creating an instance.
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
			' Runs only while the schema is not yet initialized, so repeated construction does not
			' rebuild or register the fifteen columns again.
			If Not IsSchemaInitialized Then
				' This table name has no trailing "s", unlike D_LogCtrAcessoSiges. The
				' registration string at the end of this method is identical and must stay so, as
				' must the provider name.
				Dim schema As New TableSchema.Table("D_LogCtrAcessoSigeDetail", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column order here fixes the indices used by the typed column properties.
				' FK_Pessoal is index 0 and the primary key, added last, is index 14, so moving or
				' inserting a column shifts every later index.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				' MaxLength is 0 on every column in this table, the string columns included.
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				' Declared as a plain nullable Int32 with IsForeignKey False. FK_LogCtrAcessoSige
				' below is declared the same way, so the schema itself sets up no link to another
				' table.
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.DateTime
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				Dim colvarSentido As New TableSchema.TableColumn(schema)
				colvarSentido.ColumnName = "Sentido"
				colvarSentido.DataType = DbType.String
				colvarSentido.MaxLength = 0
				colvarSentido.AutoIncrement = False
				colvarSentido.IsNullable = True
				colvarSentido.IsPrimaryKey = False
				colvarSentido.IsForeignKey = False
				colvarSentido.IsReadOnly = False
				schema.Columns.Add(colvarSentido)

				Dim colvarPontoAcesso As New TableSchema.TableColumn(schema)
				colvarPontoAcesso.ColumnName = "PontoAcesso"
				colvarPontoAcesso.DataType = DbType.String
				colvarPontoAcesso.MaxLength = 0
				colvarPontoAcesso.AutoIncrement = False
				colvarPontoAcesso.IsNullable = True
				colvarPontoAcesso.IsPrimaryKey = False
				colvarPontoAcesso.IsForeignKey = False
				colvarPontoAcesso.IsReadOnly = False
				schema.Columns.Add(colvarPontoAcesso)

				Dim colvarIdsige As New TableSchema.TableColumn(schema)
				colvarIdsige.ColumnName = "Idsige"
				colvarIdsige.DataType = DbType.Int32
				colvarIdsige.MaxLength = 0
				colvarIdsige.AutoIncrement = False
				colvarIdsige.IsNullable = True
				colvarIdsige.IsPrimaryKey = False
				colvarIdsige.IsForeignKey = False
				colvarIdsige.IsReadOnly = False
				schema.Columns.Add(colvarIdsige)

				' A nullable Int32 like FK_Pessoal. Its getter maps null to 0, so a detail row
				' with no value here reports 0.
				Dim colvarFk_LogCtrAcessoSige As New TableSchema.TableColumn(schema)
				colvarFk_LogCtrAcessoSige.ColumnName = "FK_LogCtrAcessoSige"
				colvarFk_LogCtrAcessoSige.DataType = DbType.Int32
				colvarFk_LogCtrAcessoSige.MaxLength = 0
				colvarFk_LogCtrAcessoSige.AutoIncrement = False
				colvarFk_LogCtrAcessoSige.IsNullable = True
				colvarFk_LogCtrAcessoSige.IsPrimaryKey = False
				colvarFk_LogCtrAcessoSige.IsForeignKey = False
				colvarFk_LogCtrAcessoSige.IsReadOnly = False
				schema.Columns.Add(colvarFk_LogCtrAcessoSige)

				' Autorizado and RegistoJaTratado are the two Boolean columns. Both are nullable,
				' so a row can hold True, False or null in each.
				Dim colvarAutorizado As New TableSchema.TableColumn(schema)
				colvarAutorizado.ColumnName = "Autorizado"
				colvarAutorizado.DataType = DbType.Boolean
				colvarAutorizado.MaxLength = 0
				colvarAutorizado.AutoIncrement = False
				colvarAutorizado.IsNullable = True
				colvarAutorizado.IsPrimaryKey = False
				colvarAutorizado.IsForeignKey = False
				colvarAutorizado.IsReadOnly = False
				schema.Columns.Add(colvarAutorizado)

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

				Dim colvarLocal As New TableSchema.TableColumn(schema)
				colvarLocal.ColumnName = "Local"
				colvarLocal.DataType = DbType.String
				colvarLocal.MaxLength = 0
				colvarLocal.AutoIncrement = False
				colvarLocal.IsNullable = True
				colvarLocal.IsPrimaryKey = False
				colvarLocal.IsForeignKey = False
				colvarLocal.IsReadOnly = False
				schema.Columns.Add(colvarLocal)

				Dim colvarResultado As New TableSchema.TableColumn(schema)
				colvarResultado.ColumnName = "Resultado"
				colvarResultado.DataType = DbType.String
				colvarResultado.MaxLength = 0
				colvarResultado.AutoIncrement = False
				colvarResultado.IsNullable = True
				colvarResultado.IsPrimaryKey = False
				colvarResultado.IsForeignKey = False
				colvarResultado.IsReadOnly = False
				schema.Columns.Add(colvarResultado)

				Dim colvarUtilizadorExternalID As New TableSchema.TableColumn(schema)
				colvarUtilizadorExternalID.ColumnName = "UtilizadorExternalID"
				colvarUtilizadorExternalID.DataType = DbType.String
				colvarUtilizadorExternalID.MaxLength = 0
				colvarUtilizadorExternalID.AutoIncrement = False
				colvarUtilizadorExternalID.IsNullable = True
				colvarUtilizadorExternalID.IsPrimaryKey = False
				colvarUtilizadorExternalID.IsForeignKey = False
				colvarUtilizadorExternalID.IsReadOnly = False
				schema.Columns.Add(colvarUtilizadorExternalID)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarNif As New TableSchema.TableColumn(schema)
				colvarNif.ColumnName = "Nif"
				colvarNif.DataType = DbType.String
				colvarNif.MaxLength = 0
				colvarNif.AutoIncrement = False
				colvarNif.IsNullable = True
				colvarNif.IsPrimaryKey = False
				colvarNif.IsForeignKey = False
				colvarNif.IsReadOnly = False
				schema.Columns.Add(colvarNif)

				Dim colvarRegistoJaTratado As New TableSchema.TableColumn(schema)
				colvarRegistoJaTratado.ColumnName = "RegistoJaTratado"
				colvarRegistoJaTratado.DataType = DbType.Boolean
				colvarRegistoJaTratado.MaxLength = 0
				colvarRegistoJaTratado.AutoIncrement = False
				colvarRegistoJaTratado.IsNullable = True
				colvarRegistoJaTratado.IsPrimaryKey = False
				colvarRegistoJaTratado.IsForeignKey = False
				colvarRegistoJaTratado.IsReadOnly = False
				schema.Columns.Add(colvarRegistoJaTratado)

				' Identity primary key and the single non-nullable column in this table. It is
				' placed last, which is why its typed accessor uses index 14.
				Dim colvarPk_LogCtrAcessoSigeDetail As New TableSchema.TableColumn(schema)
				colvarPk_LogCtrAcessoSigeDetail.ColumnName = "PK_LogCtrAcessoSigeDetail"
				colvarPk_LogCtrAcessoSigeDetail.DataType = DbType.Int32
				colvarPk_LogCtrAcessoSigeDetail.MaxLength = 0
				colvarPk_LogCtrAcessoSigeDetail.AutoIncrement = True
				colvarPk_LogCtrAcessoSigeDetail.IsNullable = False
				colvarPk_LogCtrAcessoSigeDetail.IsPrimaryKey = True
				colvarPk_LogCtrAcessoSigeDetail.IsForeignKey = False
				colvarPk_LogCtrAcessoSigeDetail.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogCtrAcessoSigeDetail)

				' Storing BaseSchema here is what stops the Schema getter from calling SetSQLProps
				' again on later accesses.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_LogCtrAcessoSigeDetail", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query bound to this table. Reading Schema builds the definition first if no
		''' instance has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' A null FK_Pessoal reads as 0, so a stored 0 and a missing value look the same
				' here. Fk_PessoalHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Setting it False clears the column to Nothing. Setting it True on
		''' a null column writes 0, and setting it True when a number is present keeps that number.
		''' For example, on a null column, setting True makes Fk_Pessoal read 0 and the flag read
		''' True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Dia")> _
		Public Property Dia() As DateTime
			Get
				' A null Dia reads as 1 January 1900 rather than Nothing. DiaHasValue reports
				' whether a date is actually stored.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first, so setting the flag True fills in 1900-01-01
				' only when the column is null and never overwrites an existing date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If Not value Then
					SetColumnValue(Columns.Dia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Sentido")> _
		Public Property Sentido() As String
			Get
				' String columns pass values straight through, with no substitute for null and no
				' length check in this class.
				Return GetColumnValue(Of String)(Columns.Sentido)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sentido, value)
			End Set
		End Property

		<XmlAttribute("PontoAcesso")> _
		Public Property PontoAcesso() As String
			Get
				Return GetColumnValue(Of String)(Columns.PontoAcesso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PontoAcesso, value)
			End Set
		End Property

		<XmlAttribute("Idsige")> _
		Public Property Idsige() As Integer
			Get
				' Same null-to-0 mapping as Fk_Pessoal. IdsigeHasValue distinguishes a stored 0
				' from a missing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Idsige)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Idsige, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IdsigeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Idsige) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Idsige)
				If Not value Then
					SetColumnValue(Columns.Idsige, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Idsige, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_LogCtrAcessoSige")> _
		Public Property Fk_LogCtrAcessoSige() As Integer
			Get
				' A missing value here reads as 0. Check Fk_LogCtrAcessoSigeHasValue before
				' relying on this number.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LogCtrAcessoSige)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LogCtrAcessoSige, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LogCtrAcessoSigeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LogCtrAcessoSige) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LogCtrAcessoSige)
				If Not value Then
					SetColumnValue(Columns.Fk_LogCtrAcessoSige, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LogCtrAcessoSige, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Autorizado")> _
		Public Property Autorizado() As Boolean
			Get
				' A null Autorizado reads as False, which cannot be told apart from a stored False
				' without AutorizadoHasValue.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Autorizado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Autorizado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AutorizadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Autorizado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting the flag True on a null column stores False, not True. The flag only
				' records that some value exists, and the value filled in is the getter's null
				' substitute. For example, on a null column, AutorizadoHasValue = True makes
				' Autorizado read False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Autorizado)
				If Not value Then
					SetColumnValue(Columns.Autorizado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Autorizado, False)
				End If
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A null DeletedOn reads as 1900-01-01, like Dia. DeletedOnHasValue tells whether
				' a date is really stored.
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
				' Setting it False writes Nothing to DeletedOn. Setting it True leaves an existing
				' date as it is and fills in 1900-01-01 only when the column is null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Local")> _
		Public Property Local() As String
			Get
				Return GetColumnValue(Of String)(Columns.Local)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Local, value)
			End Set
		End Property

		<XmlAttribute("Resultado")> _
		Public Property Resultado() As String
			Get
				Return GetColumnValue(Of String)(Columns.Resultado)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Resultado, value)
			End Set
		End Property

		<XmlAttribute("UtilizadorExternalID")> _
		Public Property UtilizadorExternalID() As String
			Get
				Return GetColumnValue(Of String)(Columns.UtilizadorExternalID)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.UtilizadorExternalID, value)
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("Nif")> _
		Public Property Nif() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nif)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nif, value)
			End Set
		End Property

		<XmlAttribute("RegistoJaTratado")> _
		Public Property RegistoJaTratado() As Boolean
			Get
				' A null RegistoJaTratado reads as False, the same rule as Autorizado.
				' RegistoJaTratadoHasValue reports whether the column holds a value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoJaTratado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoJaTratado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RegistoJaTratadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoJaTratado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting it True on a null column stores False, so after this call
				' RegistoJaTratado reads False while RegistoJaTratadoHasValue reads True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoJaTratado)
				If Not value Then
					SetColumnValue(Columns.RegistoJaTratado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoJaTratado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The XML name is Pk_LogCtrAcessoSigeDetail while the database column is
		''' PK_LogCtrAcessoSigeDetail. It is read as a plain Integer with no null substitute.
		''' </summary>
		<XmlAttribute("Pk_LogCtrAcessoSigeDetail")> _
		Public Property Pk_LogCtrAcessoSigeDetail() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogCtrAcessoSigeDetail)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogCtrAcessoSigeDetail, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor fetches its column by position, so every index here must equal the
		''' column's place in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property SentidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property PontoAcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property IdsigeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LogCtrAcessoSigeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property AutorizadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property LocalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ResultadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property UtilizadorExternalIDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoJaTratadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_LogCtrAcessoSigeDetailColumn() As TableSchema.TableColumn
			Get
				' Index 14 is the last column added, the primary key. Adding a column before it in
				' GetTableSchema would make this return the wrong column.
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance variable or event. The
			''' names below are Shared, so callers use them without an instance.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Several names differ in casing from their properties, for example Fk_Pessoal maps to
			''' "FK_Pessoal". Every getter and setter passes these exact strings to the base class.
			''' </summary>
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Dia As String = "Dia"
			Public Shared Sentido As String = "Sentido"
			Public Shared PontoAcesso As String = "PontoAcesso"
			Public Shared Idsige As String = "Idsige"
			Public Shared Fk_LogCtrAcessoSige As String = "FK_LogCtrAcessoSige"
			Public Shared Autorizado As String = "Autorizado"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Local As String = "Local"
			Public Shared Resultado As String = "Resultado"
			Public Shared UtilizadorExternalID As String = "UtilizadorExternalID"
			Public Shared Nome As String = "Nome"
			Public Shared Nif As String = "Nif"
			Public Shared RegistoJaTratado As String = "RegistoJaTratado"
			Public Shared Pk_LogCtrAcessoSigeDetail As String = "PK_LogCtrAcessoSigeDetail"
		End Structure
#End Region
	End Class
End Namespace
