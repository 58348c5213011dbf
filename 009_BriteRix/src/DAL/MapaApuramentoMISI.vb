Imports System.Data.Common
Imports System.Xml.Serialization
Imports SubSonic
Imports System.ComponentModel

Namespace DAL
''' <summary>
''' Serializable allows the whole record, including its column values, to be carried by binary
''' serialization, for example in session state.
''' </summary>
<Serializable()> _
Public Class  MapaApuramentoMISI
    Inherits ActiveRecord(Of MapaApuramentoMISI)
#Region ".ctors and Default Settings"
    
    ''' <summary>
    ''' The schema is built before defaults are applied, because the defaults work from the column
    ''' list. MarkNew makes a later Save insert a row rather than update one.
    ''' </summary>
    Public Sub New()
        ' Every constructor starts with this call, so even a record that is loaded by key at once
        ' has the 32-column schema behind it. After the first build, GetTableSchema finds
        ' IsSchemaInitialized set and returns without doing anything, so this call costs little on
        ' later constructions.
        SetSQLProps()
        ' Defaults are written into the new record before MarkNew, so an object created here and
        ' saved straight away carries whatever SetDefaults put into each column it fills, unless a
        ' property setter has replaced it first.
        InitSetDefaults()
        ' Insert relies on this call. It creates its item through this constructor and never sets
        ' IsNew itself, so its new-record state comes only from here. Update starts from the same
        ' state and then sets IsNew to False to undo it.
        MarkNew()
    End Sub
    
    ''' <summary>
    ''' Unlike the parameterless constructor, this one never calls SetDefaults. With
    ''' useDatabaseDefaults = False the record starts with no defaults at all, and with True it
    ''' takes the database defaults through ForceDefaults.
    ''' </summary>
    Public Sub New(ByVal useDatabaseDefaults As Boolean)
        ' The schema comes first here too, so ForceDefaults below and any later property access
        ' find the column list already built.
        SetSQLProps()
        If useDatabaseDefaults Then
            ' ForceDefaults is reached only when the argument is True. With False, nothing fills
            ' the columns before MarkNew runs.
            ForceDefaults()
        End If
        ' Both paths end in MarkNew, so a record from this constructor is new whichever way
        ' useDatabaseDefaults was set.
        MarkNew()
    End Sub
    
	''' <summary>
	''' The only caller-facing difference between the parameterless constructor and
	''' New(useDatabaseDefaults) is whether this runs.
	''' </summary>
	Private Sub InitSetDefaults()
        ' InitSetDefaults is Private and is called from three constructors: the parameterless one
        ' and the two that load a row. New(useDatabaseDefaults) is the only constructor that skips
        ' it.
        SetDefaults()
    End Sub
    
    ''' <summary>
    ''' Defaults are applied before the load, so any column the load fills replaces its default.
    ''' </summary>
    Public Sub New(ByVal keyID As Object)
        SetSQLProps()
        InitSetDefaults()
        ' keyID is typed Object, so any value can be passed. The key column is Int32, so passing
        ' 42 asks for the row whose PK_MapaApuramentoMISI is 42. This constructor neither calls
        ' MarkNew nor sets IsNew, so whether the loaded object counts as new is left to LoadByKey.
        LoadByKey(keyID)
    End Sub
    	
    ''' <summary>
    ''' columnName should be one of the names in Columns, which match the database column names
    ''' rather than the property names; for example "PK_MapaApuramentoMISI", not
    ''' "Pk_MapaApuramentoMISI".
    ''' </summary>
    Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
        SetSQLProps()
        InitSetDefaults()
        ' The lookup can use any column, not just the key. FK_Escola is not declared unique in
        ' this schema, so New(Columns.Fk_Escola, 7) may match several rows. Which of them is
        ' loaded is decided by LoadByParam.
        LoadByParam(columnName,columnValue)
    End Sub
    
    ''' <summary>
    ''' Every constructor calls this first, so the schema exists before any column is read or
    ''' written.
    ''' </summary>
    Protected Shared Sub SetSQLProps()
        ' GetTableSchema is Private, so this Protected Shared wrapper is the way into it from a
        ' derived class. Inside this class, both the constructors and the Schema property reach
        ' the build through this method.
        GetTableSchema()
    End Sub
#End Region
    
#Region "Schema Accessor"
    ''' <summary>
    ''' Built lazily: the first access from shared code builds and registers the schema if no
    ''' constructor has run yet.
    ''' </summary>
    Public Shared ReadOnly Property Schema() As TableSchema.Table
        Get
            ' BaseSchema is assigned only at the end of GetTableSchema. Shared code that runs
            ' before any instance exists, such as CreateQuery or a typed column accessor,
            ' therefore takes this branch and triggers the build.
            If BaseSchema Is Nothing Then
                SetSQLProps()
            End If
            ' After the first build, every call returns the same shared BaseSchema. The typed
            ' column accessors index into it by position.
            Return BaseSchema
        End Get
    End Property
    
    ''' <summary>
    ''' Builds one TableSchema.Table for D_MapaApuramentoMISI with 32 columns, publishes it as
    ''' BaseSchema and registers it with the provider under the same table name. The provider name
    ''' SubSonicProvider appears twice, once in DataService.GetInstance and once in the AddSchema
    ''' call, and both must name the same provider.
    ''' </summary>
    Private Shared Sub GetTableSchema()       
        ' The schema is built only while it is not yet initialised. Later calls reuse the shared
        ' BaseSchema, so changes to the column definitions below take effect only when a new
        ' schema is built.
        If Not IsSchemaInitialized Then        
            'Schema declaration
            Dim schema As TableSchema.Table = New TableSchema.Table("D_MapaApuramentoMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
            ' The column collection starts empty, and the Add calls below fill it in a fixed
            ' order. The typed column accessors depend on that order, not on the names.
            schema.Columns = New TableSchema.TableColumnCollection()
            ' With SchemaName set to dbo, the table is addressed as dbo.D_MapaApuramentoMISI.
            schema.SchemaName = "dbo"
            'columns
            
            Dim colvarPk_MapaApuramentoMISI As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' The stored name uses the capital prefix PK_. Columns.Pk_MapaApuramentoMISI holds the
            ' same string, and the key property looks the column up by it.
            colvarPk_MapaApuramentoMISI.ColumnName = "PK_MapaApuramentoMISI"
            ' Int32 bounds the key: the largest value the column can hold is 2147483647.
            colvarPk_MapaApuramentoMISI.DataType = DbType.Int32
            ' MaxLength 0 is set on every fixed-size column in this schema. Only CreatedBy and
            ' ModifiedBy give a length.
            colvarPk_MapaApuramentoMISI.MaxLength = 0
            ' The database generates the key on insert. Insert never sets it; Update needs it to
            ' find the row.
            colvarPk_MapaApuramentoMISI.AutoIncrement = True
            ' The key is the only column declared not nullable. The other 31 all accept null,
            ' which is why 29 of their properties have a HasValue companion and the remaining two
            ' return strings.
            colvarPk_MapaApuramentoMISI.IsNullable = False
            ' This is the only IsPrimaryKey column, so a single Int32 identifies a row, and Update
            ' needs nothing else to find it.
            colvarPk_MapaApuramentoMISI.IsPrimaryKey = True
            colvarPk_MapaApuramentoMISI.IsForeignKey = False
            ' IsReadOnly is False for every column in this schema, the key included.
            colvarPk_MapaApuramentoMISI.IsReadOnly = False
            
            schema.Columns.Add(colvarPk_MapaApuramentoMISI)
            
            Dim colvarFk_Escola As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' The database spelling is FK_Escola with a capital FK_, which matches
            ' Columns.Fk_Escola. The property and its XML attribute use Fk_Escola instead.
            colvarFk_Escola.ColumnName = "FK_Escola"
            colvarFk_Escola.DataType = DbType.Int32
            colvarFk_Escola.MaxLength = 0
            colvarFk_Escola.AutoIncrement = False
            ' The column is nullable, so a record can exist with no school key at all.
            ' Fk_EscolaHasValue reports that case.
            colvarFk_Escola.IsNullable = True
            colvarFk_Escola.IsPrimaryKey = False
            ' The name suggests a link to a school, but IsForeignKey is False, so this schema
            ' declares no relation to another table.
            colvarFk_Escola.IsForeignKey = False
            colvarFk_Escola.IsReadOnly = False
            
            ' This is the second Add, so FK_Escola sits at index 1, the position Fk_EscolaColumn
            ' returns.
            schema.Columns.Add(colvarFk_Escola)
            
            Dim colvarAnoCivil As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarAnoCivil.ColumnName = "AnoCivil"
            ' AnoCivil is a plain Int32, not a date type, so a year such as 2015 is stored as the
            ' integer 2015.
            colvarAnoCivil.DataType = DbType.Int32
            colvarAnoCivil.MaxLength = 0
            colvarAnoCivil.AutoIncrement = False
            ' Like every non-key column it is nullable, and the AnoCivil getter maps null to 0.
            colvarAnoCivil.IsNullable = True
            colvarAnoCivil.IsPrimaryKey = False
            colvarAnoCivil.IsForeignKey = False
            colvarAnoCivil.IsReadOnly = False
            
            ' Third Add, so AnoCivil is at index 2, which AnoCivilColumn reads.
            schema.Columns.Add(colvarAnoCivil)
            
            Dim colvarVencimentosAnual As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarVencimentosAnual.ColumnName = "VencimentosAnual"
            ' DbType.Double matches the Double type of the VencimentosAnual property.
            colvarVencimentosAnual.DataType = DbType.Double
            colvarVencimentosAnual.MaxLength = 0
            colvarVencimentosAnual.AutoIncrement = False
            colvarVencimentosAnual.IsNullable = True
            colvarVencimentosAnual.IsPrimaryKey = False
            colvarVencimentosAnual.IsForeignKey = False
            colvarVencimentosAnual.IsReadOnly = False
            
            ' Fourth Add, index 3, read by VencimentosAnualColumn.
            schema.Columns.Add(colvarVencimentosAnual)
            
            Dim colvarVencimentosMes As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarVencimentosMes.ColumnName = "VencimentosMes"
            ' Declared the same way as the annual column. The schema declares no relation between
            ' VencimentosMes and VencimentosAnual.
            colvarVencimentosMes.DataType = DbType.Double
            colvarVencimentosMes.MaxLength = 0
            colvarVencimentosMes.AutoIncrement = False
            colvarVencimentosMes.IsNullable = True
            colvarVencimentosMes.IsPrimaryKey = False
            colvarVencimentosMes.IsForeignKey = False
            colvarVencimentosMes.IsReadOnly = False
            
            ' Index 4, which VencimentosMesColumn returns.
            schema.Columns.Add(colvarVencimentosMes)
            
            Dim colvarSubRefeicaoAnual As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSubRefeicaoAnual.ColumnName = "SubRefeicaoAnual"
            colvarSubRefeicaoAnual.DataType = DbType.Double
            colvarSubRefeicaoAnual.MaxLength = 0
            colvarSubRefeicaoAnual.AutoIncrement = False
            colvarSubRefeicaoAnual.IsNullable = True
            colvarSubRefeicaoAnual.IsPrimaryKey = False
            colvarSubRefeicaoAnual.IsForeignKey = False
            colvarSubRefeicaoAnual.IsReadOnly = False
            
            ' Index 5, returned by SubRefeicaoAnualColumn.
            schema.Columns.Add(colvarSubRefeicaoAnual)
            
            Dim colvarSubRefeicaoMes As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSubRefeicaoMes.ColumnName = "SubRefeicaoMes"
            colvarSubRefeicaoMes.DataType = DbType.Double
            colvarSubRefeicaoMes.MaxLength = 0
            colvarSubRefeicaoMes.AutoIncrement = False
            colvarSubRefeicaoMes.IsNullable = True
            colvarSubRefeicaoMes.IsPrimaryKey = False
            colvarSubRefeicaoMes.IsForeignKey = False
            colvarSubRefeicaoMes.IsReadOnly = False
            
            ' Index 6, returned by SubRefeicaoMesColumn.
            schema.Columns.Add(colvarSubRefeicaoMes)
            
            Dim colvarSegurancaSocial As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSegurancaSocial.ColumnName = "SegurancaSocial"
            colvarSegurancaSocial.DataType = DbType.Double
            colvarSegurancaSocial.MaxLength = 0
            colvarSegurancaSocial.AutoIncrement = False
            colvarSegurancaSocial.IsNullable = True
            colvarSegurancaSocial.IsPrimaryKey = False
            colvarSegurancaSocial.IsForeignKey = False
            colvarSegurancaSocial.IsReadOnly = False
            
            ' Index 7, returned by SegurancaSocialColumn.
            schema.Columns.Add(colvarSegurancaSocial)
            
            Dim colvarCGASetDez As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCGASetDez.ColumnName = "CGASetDez"
            ' CGASetDez and CGAJanAgo are declared identically, as two separate nullable Double
            ' columns.
            colvarCGASetDez.DataType = DbType.Double
            colvarCGASetDez.MaxLength = 0
            colvarCGASetDez.AutoIncrement = False
            colvarCGASetDez.IsNullable = True
            colvarCGASetDez.IsPrimaryKey = False
            colvarCGASetDez.IsForeignKey = False
            colvarCGASetDez.IsReadOnly = False
            
            ' Index 8, returned by CGASetDezColumn.
            schema.Columns.Add(colvarCGASetDez)
            
            Dim colvarCGAJanAgo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCGAJanAgo.ColumnName = "CGAJanAgo"
            colvarCGAJanAgo.DataType = DbType.Double
            colvarCGAJanAgo.MaxLength = 0
            colvarCGAJanAgo.AutoIncrement = False
            colvarCGAJanAgo.IsNullable = True
            colvarCGAJanAgo.IsPrimaryKey = False
            colvarCGAJanAgo.IsForeignKey = False
            colvarCGAJanAgo.IsReadOnly = False
            
            ' Index 9, returned by CGAJanAgoColumn.
            schema.Columns.Add(colvarCGAJanAgo)
            
            Dim colvarSeguros As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSeguros.ColumnName = "Seguros"
            colvarSeguros.DataType = DbType.Double
            colvarSeguros.MaxLength = 0
            colvarSeguros.AutoIncrement = False
            colvarSeguros.IsNullable = True
            colvarSeguros.IsPrimaryKey = False
            colvarSeguros.IsForeignKey = False
            colvarSeguros.IsReadOnly = False
            
            ' Index 10, returned by SegurosColumn.
            schema.Columns.Add(colvarSeguros)
            
            Dim colvarDespesasFunc As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDespesasFunc.ColumnName = "DespesasFunc"
            colvarDespesasFunc.DataType = DbType.Double
            colvarDespesasFunc.MaxLength = 0
            colvarDespesasFunc.AutoIncrement = False
            colvarDespesasFunc.IsNullable = True
            colvarDespesasFunc.IsPrimaryKey = False
            colvarDespesasFunc.IsForeignKey = False
            colvarDespesasFunc.IsReadOnly = False
            
            ' Index 11, returned by DespesasFuncColumn.
            schema.Columns.Add(colvarDespesasFunc)
            
            Dim colvarVencPsicologo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarVencPsicologo.ColumnName = "VencPsicologo"
            colvarVencPsicologo.DataType = DbType.Double
            colvarVencPsicologo.MaxLength = 0
            colvarVencPsicologo.AutoIncrement = False
            colvarVencPsicologo.IsNullable = True
            colvarVencPsicologo.IsPrimaryKey = False
            colvarVencPsicologo.IsForeignKey = False
            colvarVencPsicologo.IsReadOnly = False
            
            ' Index 12, returned by VencPsicologoColumn.
            schema.Columns.Add(colvarVencPsicologo)
            
            Dim colvarSegSocialPsicologo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSegSocialPsicologo.ColumnName = "SegSocialPsicologo"
            colvarSegSocialPsicologo.DataType = DbType.Double
            colvarSegSocialPsicologo.MaxLength = 0
            colvarSegSocialPsicologo.AutoIncrement = False
            colvarSegSocialPsicologo.IsNullable = True
            colvarSegSocialPsicologo.IsPrimaryKey = False
            colvarSegSocialPsicologo.IsForeignKey = False
            colvarSegSocialPsicologo.IsReadOnly = False
            
            ' Index 13, returned by SegSocialPsicologoColumn.
            schema.Columns.Add(colvarSegSocialPsicologo)
            
            Dim colvarSeguroPsicologo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSeguroPsicologo.ColumnName = "SeguroPsicologo"
            colvarSeguroPsicologo.DataType = DbType.Double
            colvarSeguroPsicologo.MaxLength = 0
            colvarSeguroPsicologo.AutoIncrement = False
            colvarSeguroPsicologo.IsNullable = True
            colvarSeguroPsicologo.IsPrimaryKey = False
            colvarSeguroPsicologo.IsForeignKey = False
            colvarSeguroPsicologo.IsReadOnly = False
            
            ' Index 14, returned by SeguroPsicologoColumn.
            schema.Columns.Add(colvarSeguroPsicologo)
            
            Dim colvarCantinaPropria As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCantinaPropria.ColumnName = "CantinaPropria"
            ' CantinaPropria and NaoTemCantina are separate nullable columns. Nothing in this
            ' class keeps them consistent with each other, so both may be True, both False, or
            ' either null.
            colvarCantinaPropria.DataType = DbType.Boolean
            ' As with every fixed-size type here, MaxLength is 0; a Boolean needs no length.
            colvarCantinaPropria.MaxLength = 0
            colvarCantinaPropria.AutoIncrement = False
            colvarCantinaPropria.IsNullable = True
            colvarCantinaPropria.IsPrimaryKey = False
            colvarCantinaPropria.IsForeignKey = False
            colvarCantinaPropria.IsReadOnly = False
            
            ' Index 15, returned by CantinaPropriaColumn. Its partner NaoTemCantina is added much
            ' later, at index 29.
            schema.Columns.Add(colvarCantinaPropria)
            
            Dim colvarVencCantina As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarVencCantina.ColumnName = "VencCantina"
            colvarVencCantina.DataType = DbType.Double
            colvarVencCantina.MaxLength = 0
            colvarVencCantina.AutoIncrement = False
            colvarVencCantina.IsNullable = True
            colvarVencCantina.IsPrimaryKey = False
            colvarVencCantina.IsForeignKey = False
            colvarVencCantina.IsReadOnly = False
            
            ' Index 16, returned by VencCantinaColumn.
            schema.Columns.Add(colvarVencCantina)
            
            Dim colvarSegSocialCantina As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSegSocialCantina.ColumnName = "SegSocialCantina"
            colvarSegSocialCantina.DataType = DbType.Double
            colvarSegSocialCantina.MaxLength = 0
            colvarSegSocialCantina.AutoIncrement = False
            colvarSegSocialCantina.IsNullable = True
            colvarSegSocialCantina.IsPrimaryKey = False
            colvarSegSocialCantina.IsForeignKey = False
            colvarSegSocialCantina.IsReadOnly = False
            
            ' Index 17, returned by SegSocialCantinaColumn.
            schema.Columns.Add(colvarSegSocialCantina)
            
            Dim colvarSeguroCantina As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSeguroCantina.ColumnName = "SeguroCantina"
            colvarSeguroCantina.DataType = DbType.Double
            colvarSeguroCantina.MaxLength = 0
            colvarSeguroCantina.AutoIncrement = False
            colvarSeguroCantina.IsNullable = True
            colvarSeguroCantina.IsPrimaryKey = False
            colvarSeguroCantina.IsForeignKey = False
            colvarSeguroCantina.IsReadOnly = False
            
            ' Index 18, returned by SeguroCantinaColumn.
            schema.Columns.Add(colvarSeguroCantina)
            
            Dim colvarPrecoRefeicao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarPrecoRefeicao.ColumnName = "PrecoRefeicao"
            colvarPrecoRefeicao.DataType = DbType.Double
            colvarPrecoRefeicao.MaxLength = 0
            colvarPrecoRefeicao.AutoIncrement = False
            colvarPrecoRefeicao.IsNullable = True
            colvarPrecoRefeicao.IsPrimaryKey = False
            colvarPrecoRefeicao.IsForeignKey = False
            colvarPrecoRefeicao.IsReadOnly = False
            
            ' Index 19, returned by PrecoRefeicaoColumn.
            schema.Columns.Add(colvarPrecoRefeicao)
            
            Dim colvarNumeroAlunos As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumeroAlunos.ColumnName = "NumeroAlunos"
            ' NumeroAlunos is Int32 rather than Double, so only whole numbers such as 320 can be
            ' stored.
            colvarNumeroAlunos.DataType = DbType.Int32
            colvarNumeroAlunos.MaxLength = 0
            colvarNumeroAlunos.AutoIncrement = False
            colvarNumeroAlunos.IsNullable = True
            colvarNumeroAlunos.IsPrimaryKey = False
            colvarNumeroAlunos.IsForeignKey = False
            colvarNumeroAlunos.IsReadOnly = False
            
            ' Index 20, returned by NumeroAlunosColumn.
            schema.Columns.Add(colvarNumeroAlunos)
            
            Dim colvarValorGlobal As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarValorGlobal.ColumnName = "ValorGlobal"
            colvarValorGlobal.DataType = DbType.Double
            colvarValorGlobal.MaxLength = 0
            colvarValorGlobal.AutoIncrement = False
            colvarValorGlobal.IsNullable = True
            colvarValorGlobal.IsPrimaryKey = False
            colvarValorGlobal.IsForeignKey = False
            colvarValorGlobal.IsReadOnly = False
            
            ' Index 21, returned by ValorGlobalColumn.
            schema.Columns.Add(colvarValorGlobal)
            
            Dim colvarValorContrato As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarValorContrato.ColumnName = "ValorContrato"
            colvarValorContrato.DataType = DbType.Double
            colvarValorContrato.MaxLength = 0
            colvarValorContrato.AutoIncrement = False
            colvarValorContrato.IsNullable = True
            colvarValorContrato.IsPrimaryKey = False
            colvarValorContrato.IsForeignKey = False
            colvarValorContrato.IsReadOnly = False
            
            ' Index 22, returned by ValorContratoColumn.
            schema.Columns.Add(colvarValorContrato)
            
            Dim colvarValorPago As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarValorPago.ColumnName = "ValorPago"
            colvarValorPago.DataType = DbType.Double
            colvarValorPago.MaxLength = 0
            colvarValorPago.AutoIncrement = False
            colvarValorPago.IsNullable = True
            colvarValorPago.IsPrimaryKey = False
            colvarValorPago.IsForeignKey = False
            colvarValorPago.IsReadOnly = False
            
            ' Index 23, returned by ValorPagoColumn.
            schema.Columns.Add(colvarValorPago)
            
            Dim colvarValorAditamento As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarValorAditamento.ColumnName = "ValorAditamento"
            colvarValorAditamento.DataType = DbType.Double
            colvarValorAditamento.MaxLength = 0
            colvarValorAditamento.AutoIncrement = False
            colvarValorAditamento.IsNullable = True
            colvarValorAditamento.IsPrimaryKey = False
            colvarValorAditamento.IsForeignKey = False
            colvarValorAditamento.IsReadOnly = False
            
            ' Index 24, returned by ValorAditamentoColumn. The four audit columns follow.
            schema.Columns.Add(colvarValorAditamento)
            
            Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCreatedOn.ColumnName = "CreatedOn"
            ' The CreatedOn getter substitutes 1 January 1900 when this column is null.
            colvarCreatedOn.DataType = DbType.DateTime
            colvarCreatedOn.MaxLength = 0
            colvarCreatedOn.AutoIncrement = False
            colvarCreatedOn.IsNullable = True
            colvarCreatedOn.IsPrimaryKey = False
            colvarCreatedOn.IsForeignKey = False
            colvarCreatedOn.IsReadOnly = False
            
            ' Index 25, returned by CreatedOnColumn.
            schema.Columns.Add(colvarCreatedOn)
            
            Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCreatedBy.ColumnName = "CreatedBy"
            colvarCreatedBy.DataType = DbType.AnsiString
            ' AnsiString with MaxLength 50 means a non-Unicode value of at most 50 characters.
            colvarCreatedBy.MaxLength = 50
            colvarCreatedBy.AutoIncrement = False
            colvarCreatedBy.IsNullable = True
            colvarCreatedBy.IsPrimaryKey = False
            colvarCreatedBy.IsForeignKey = False
            colvarCreatedBy.IsReadOnly = False
            
            ' Index 26, returned by CreatedByColumn.
            schema.Columns.Add(colvarCreatedBy)
            
            Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarModifiedOn.ColumnName = "ModifiedOn"
            colvarModifiedOn.DataType = DbType.DateTime
            colvarModifiedOn.MaxLength = 0
            colvarModifiedOn.AutoIncrement = False
            colvarModifiedOn.IsNullable = True
            colvarModifiedOn.IsPrimaryKey = False
            colvarModifiedOn.IsForeignKey = False
            colvarModifiedOn.IsReadOnly = False
            
            ' Index 27, returned by ModifiedOnColumn.
            schema.Columns.Add(colvarModifiedOn)
            
            Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarModifiedBy.ColumnName = "ModifiedBy"
            colvarModifiedBy.DataType = DbType.AnsiString
            ' Same limit as CreatedBy: at most 50 non-Unicode characters.
            colvarModifiedBy.MaxLength = 50
            colvarModifiedBy.AutoIncrement = False
            colvarModifiedBy.IsNullable = True
            colvarModifiedBy.IsPrimaryKey = False
            colvarModifiedBy.IsForeignKey = False
            colvarModifiedBy.IsReadOnly = False
            
            ' Index 28, returned by ModifiedByColumn.
            schema.Columns.Add(colvarModifiedBy)
            
            Dim colvarNaoTemCantina As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNaoTemCantina.ColumnName = "NaoTemCantina"
            ' Boolean like CantinaPropria, but declared after the audit columns, so its index is
            ' 29 rather than next to CantinaPropria at 15.
            colvarNaoTemCantina.DataType = DbType.Boolean
            colvarNaoTemCantina.MaxLength = 0
            colvarNaoTemCantina.AutoIncrement = False
            colvarNaoTemCantina.IsNullable = True
            colvarNaoTemCantina.IsPrimaryKey = False
            colvarNaoTemCantina.IsForeignKey = False
            colvarNaoTemCantina.IsReadOnly = False
            
            ' Index 29, returned by NaoTemCantinaColumn.
            schema.Columns.Add(colvarNaoTemCantina)
            
            Dim colvarTotalRefeicoesEscalaoA As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTotalRefeicoesEscalaoA.ColumnName = "TotalRefeicoesEscalaoA"
            ' An Int32 count. TotalRefeicoesEscalaoA and TotalRefeicoesEscalaoB are two separate
            ' columns, and this schema has no column holding their total.
            colvarTotalRefeicoesEscalaoA.DataType = DbType.Int32
            colvarTotalRefeicoesEscalaoA.MaxLength = 0
            colvarTotalRefeicoesEscalaoA.AutoIncrement = False
            colvarTotalRefeicoesEscalaoA.IsNullable = True
            colvarTotalRefeicoesEscalaoA.IsPrimaryKey = False
            colvarTotalRefeicoesEscalaoA.IsForeignKey = False
            colvarTotalRefeicoesEscalaoA.IsReadOnly = False
            
            ' Index 30, returned by TotalRefeicoesEscalaoAColumn.
            schema.Columns.Add(colvarTotalRefeicoesEscalaoA)
            
            Dim colvarTotalRefeicoesEscalaoB As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTotalRefeicoesEscalaoB.ColumnName = "TotalRefeicoesEscalaoB"
            colvarTotalRefeicoesEscalaoB.DataType = DbType.Int32
            colvarTotalRefeicoesEscalaoB.MaxLength = 0
            colvarTotalRefeicoesEscalaoB.AutoIncrement = False
            colvarTotalRefeicoesEscalaoB.IsNullable = True
            colvarTotalRefeicoesEscalaoB.IsPrimaryKey = False
            colvarTotalRefeicoesEscalaoB.IsForeignKey = False
            colvarTotalRefeicoesEscalaoB.IsReadOnly = False
            
            schema.Columns.Add(colvarTotalRefeicoesEscalaoB)
            
            ' Schema reads BaseSchema and rebuilds when it is Nothing, so it is assigned only
            ' after every column has been added.
            BaseSchema = schema
            'add this schema to the provider
            'so we can query it later
            DataService.Providers("SubSonicProvider").AddSchema("D_MapaApuramentoMISI", schema)
        End If
    End Sub
#End Region
    
#Region "Query Accessor"
	''' <summary>
	''' Each call returns a new Query over the shared schema, so conditions added to one query do
	''' not appear in the next.
	''' </summary>
	Public Shared Function CreateQuery() As Query
		' Going through Schema rather than BaseSchema makes sure the schema is built before the
		' query uses it.
		Return New Query(Schema)
	End Function
#End Region
    
#Region "Props"
  
    ''' <summary>
    ''' Each value property is written as an XML attribute, but each HasValue companion is
    ''' XmlIgnore. XML output therefore shows a null column as 0, False or 1 January 1900, and the
    ''' null is lost on a round trip.
    ''' </summary>
    <XmlAttribute("Pk_MapaApuramentoMISI")> _
    Public Property Pk_MapaApuramentoMISI As Integer 
	  
		Get
			' Reads the key as a plain Integer with no null test, unlike every other value-type
			' getter. The key is the only column declared not nullable.
			Return GetColumnValue(Of Integer)(Columns.Pk_MapaApuramentoMISI)
		End Get
		Set(ByVal value as Integer)
			' Update assigns the key through this setter before it sets IsNew to False, which is
			' how its Save reaches an existing row.
			SetColumnValue(Columns.Pk_MapaApuramentoMISI, value)
        End Set
    End Property
  
    ''' <summary>
    ''' The XML attribute takes the property spelling Fk_Escola, not the database name FK_Escola.
    ''' For the two key columns, the XML names and the Columns strings therefore differ in case.
    ''' </summary>
    <XmlAttribute("Fk_Escola")> _
    Public Property Fk_Escola As Integer 
	  
		Get
            ' When the column is null this returns Nothing, which VB turns into 0 for an Integer
            ' result. A missing school key and a stored 0 therefore read the same here; use
            ' Fk_EscolaHasValue to tell them apart.
            If Me.GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Escola) Is Nothing Then
                ' With FK_Escola null, for example, GetColumnValue returns Nothing, this branch
                ' runs, and the caller receives 0.
                Return Nothing
            Else
                ' The value is fetched a second time, and the Nullable(Of Integer) is unwrapped
                ' into the Integer result, so a stored 12 comes back as 12.
                Return Me.GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Escola)
            End If

		End Get
        Set(ByVal value As Integer)
            ' The setter takes a plain Integer, so it can never store null. Only Fk_EscolaHasValue
            ' = False clears the column.
            SetColumnValue(Columns.Fk_Escola, value)
        End Set
    End Property
    ''' <summary>
    ''' Fk_EscolaHasValue returns False exactly where Fk_Escola returns its 0 placeholder for null.
    ''' It returns True for any stored number, 0 included.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_EscolaHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Escola) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Setting False writes null to the column. Setting True writes 0 only if the column is
            ' currently null, so an existing value is never overwritten.
            Dim oVal As System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Escola)
            ' Suppose FK_Escola holds 12. Setting False stores null; after that, Fk_Escola reads 0
            ' and this property reads False.
            If Not value Then
                ' Passing Nothing as the value is how a column is cleared. The typed Fk_Escola
                ' setter cannot do this.
                SetColumnValue(Columns.Fk_Escola, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' This branch runs only when value is True and the column is null, because the
                ' first branch took every False. VB evaluates both sides of the And, but both are
                ' plain Booleans with no side effects.
                SetColumnValue(Columns.Fk_Escola, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("AnoCivil")> _
    Public Property AnoCivil As Integer 
	  
		Get
            ' A null year reads as 0, the same as a stored 0; check AnoCivilHasValue before
            ' treating the result as a year.
            If Me.GetColumnValue(Of System.Nullable(Of Integer))(Columns.AnoCivil) Is Nothing Then
                ' A null AnoCivil yields the Integer default 0 here. A filter such as AnoCivil =
                ' 2015 applied through this property therefore never matches a row whose year is
                ' null.
                Return Nothing
            Else
                ' Unwraps the stored Nullable(Of Integer), so a stored 2015 returns 2015.
                Return Me.GetColumnValue(Of System.Nullable(Of Integer))(Columns.AnoCivil)
            End If

		End Get
        Set(ByVal value As Integer)
            ' A plain Integer cannot carry null, so assigning here always stores a number;
            ' clearing goes through AnoCivilHasValue.
            SetColumnValue(Columns.AnoCivil, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property AnoCivilHasValue() As Boolean
        Get
            ' Tests the same nullable read the AnoCivil getter uses, so the two never disagree
            ' about null.
            If GetColumnValue(Of System.Nullable(Of Integer))(Columns.AnoCivil) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            ' False clears the year to null; True stores 0 only when the year is currently null.
            Dim oVal As System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.AnoCivil)
            ' With 2015 stored, setting True changes nothing and setting False clears the year to
            ' null. Setting True again then stores 0, so the year reads 0 with HasValue True.
            If Not value Then
                SetColumnValue(Columns.AnoCivil, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' 0 is the placeholder for every Integer column in this class. For AnoCivil it is
                ' not a real year.
                SetColumnValue(Columns.AnoCivil, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("VencimentosAnual")> _
    Public Property VencimentosAnual As Double 
	  
		Get
            ' A null annual salary reads as 0.0, the same as a stored zero;
            ' VencimentosAnualHasValue tells them apart.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.VencimentosAnual) Is Nothing Then
                ' Return Nothing in a Double function gives 0.0, so a null VencimentosAnual
                ' contributes 0 to any sum built from these properties.
                Return Nothing
            Else
                ' A stored amount is unwrapped from Nullable(Of Double) and returned unchanged;
                ' 18000.5 comes back as 18000.5.
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.VencimentosAnual)
            End If

		End Get
        Set(ByVal value As Double)
            ' No range check is made, so negative amounts are stored as given. After this setter,
            ' the column is always non-null.
            SetColumnValue(Columns.VencimentosAnual, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property VencimentosAnualHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.VencimentosAnual) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            ' True on a null column stores 0; True on an existing amount leaves it unchanged.
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.VencimentosAnual)
            ' False clears the amount to null. The next read of VencimentosAnual then gives 0.0,
            ' and this property gives False.
            If Not value Then
                SetColumnValue(Columns.VencimentosAnual, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' An Integer 0 is passed as the placeholder here, as it is for every numeric
                ' column, the Double ones included.
                SetColumnValue(Columns.VencimentosAnual, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("VencimentosMes")> _
    Public Property VencimentosMes As Double 
	  
		Get
            ' The monthly and annual salary columns are stored independently; this class does not
            ' derive one from the other. A null monthly value reads as 0.0.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.VencimentosMes) Is Nothing Then
                ' After Insert or Update this column is never null, because both pass a Double. A
                ' null here comes from the database or from VencimentosMesHasValue = False.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.VencimentosMes)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the Double as given and leaves VencimentosAnual untouched.
            SetColumnValue(Columns.VencimentosMes, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property VencimentosMesHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.VencimentosMes) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.VencimentosMes)
            If Not value Then
                SetColumnValue(Columns.VencimentosMes, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Reached only for True on a null column. An existing monthly value such as 1500.0
                ' is kept.
                SetColumnValue(Columns.VencimentosMes, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("SubRefeicaoAnual")> _
    Public Property SubRefeicaoAnual As Double 
	  
		Get
            ' A null annual meal allowance reads as 0.0, the same as a stored zero.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SubRefeicaoAnual) Is Nothing Then
                ' In the null case, Return Nothing becomes 0.0 for this Double result.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SubRefeicaoAnual)
            End If

		End Get
        Set(ByVal value As Double)
            ' Any Double, negatives included, is stored, and SubRefeicaoAnualHasValue reads True
            ' afterwards.
            SetColumnValue(Columns.SubRefeicaoAnual, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property SubRefeicaoAnualHasValue() As Boolean
        Get
            ' False only when the SubRefeicaoAnual column holds null; a stored 0.0 gives True.
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.SubRefeicaoAnual) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.SubRefeicaoAnual)
            If Not value Then
                SetColumnValue(Columns.SubRefeicaoAnual, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Writes the 0 placeholder into a null column. The getter still reads 0.0 as
                ' before, but HasValue now reports True.
                SetColumnValue(Columns.SubRefeicaoAnual, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("SubRefeicaoMes")> _
    Public Property SubRefeicaoMes As Double 
	  
		Get
            ' A null monthly meal allowance reads as 0.0. As with salaries, nothing here links it
            ' to SubRefeicaoAnual.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SubRefeicaoMes) Is Nothing Then
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SubRefeicaoMes)
            End If

		End Get
        Set(ByVal value As Double)
            SetColumnValue(Columns.SubRefeicaoMes, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property SubRefeicaoMesHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.SubRefeicaoMes) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.SubRefeicaoMes)
            ' Clearing SubRefeicaoMes leaves SubRefeicaoAnual as it was, because each HasValue
            ' setter touches only its own column.
            If Not value Then
                SetColumnValue(Columns.SubRefeicaoMes, Nothing)
            ElseIf value And Not oVal.HasValue Then
                SetColumnValue(Columns.SubRefeicaoMes, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("SegurancaSocial")> _
    Public Property SegurancaSocial As Double 
	  
		Get
            ' A null social security amount reads as 0.0; SegurancaSocialHasValue tells null from
            ' zero.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SegurancaSocial) Is Nothing Then
                ' Null becomes 0.0 here, so adding SegurancaSocial to VencimentosMes, for example
                ' 1500 + 0, gives the salary alone when this column is null.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SegurancaSocial)
            End If

		End Get
        Set(ByVal value As Double)
            ' Any Double is accepted, and SegurancaSocialHasValue is True after this call.
            SetColumnValue(Columns.SegurancaSocial, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property SegurancaSocialHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.SegurancaSocial) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.SegurancaSocial)
            If Not value Then
                SetColumnValue(Columns.SegurancaSocial, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null column is changed. An existing amount, even 0.0, stays as it is.
                SetColumnValue(Columns.SegurancaSocial, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("CGASetDez")> _
    Public Property CGASetDez As Double 
	  
		Get
            ' A null CGASetDez reads as 0.0, the same as a stored zero.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.CGASetDez) Is Nothing Then
                ' In the null branch the Double result is 0.0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.CGASetDez)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the amount given, with no link to CGAJanAgo.
            SetColumnValue(Columns.CGASetDez, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property CGASetDezHasValue() As Boolean
        Get
            ' Reports whether CGASetDez holds any number, 0.0 included.
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.CGASetDez) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.CGASetDez)
            If Not value Then
                SetColumnValue(Columns.CGASetDez, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' A null CGASetDez becomes 0 here; an existing value is left alone.
                SetColumnValue(Columns.CGASetDez, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("CGAJanAgo")> _
    Public Property CGAJanAgo As Double 
	  
		Get
            ' A null CGAJanAgo reads as 0.0. It is stored independently of CGASetDez; the class
            ' computes no total from the two.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.CGAJanAgo) Is Nothing Then
                ' In the null branch the Double result is 0.0, so CGASetDez + CGAJanAgo, for
                ' example 300 + 0, equals CGASetDez alone when CGAJanAgo is null.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.CGAJanAgo)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the Double as given.
            SetColumnValue(Columns.CGAJanAgo, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property CGAJanAgoHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.CGAJanAgo) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.CGAJanAgo)
            ' False clears CGAJanAgo to null and leaves CGASetDez untouched.
            If Not value Then
                SetColumnValue(Columns.CGAJanAgo, Nothing)
            ElseIf value And Not oVal.HasValue Then
                SetColumnValue(Columns.CGAJanAgo, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("Seguros")> _
    Public Property Seguros As Double 
	  
		Get
            ' A null insurance amount reads as 0.0.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.Seguros) Is Nothing Then
                ' In the null branch the result is 0.0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.Seguros)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the amount with no sign or range check.
            SetColumnValue(Columns.Seguros, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property SegurosHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.Seguros) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.Seguros)
            If Not value Then
                SetColumnValue(Columns.Seguros, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Placeholder 0 for a null Seguros column only.
                SetColumnValue(Columns.Seguros, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("DespesasFunc")> _
    Public Property DespesasFunc As Double 
	  
		Get
            ' A null DespesasFunc reads as 0.0.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.DespesasFunc) Is Nothing Then
                ' In the null branch the result is 0.0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.DespesasFunc)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the amount as given; DespesasFuncHasValue is True afterwards.
            SetColumnValue(Columns.DespesasFunc, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property DespesasFuncHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.DespesasFunc) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.DespesasFunc)
            If Not value Then
                SetColumnValue(Columns.DespesasFunc, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' A null DespesasFunc becomes 0 only when HasValue is set True.
                SetColumnValue(Columns.DespesasFunc, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("VencPsicologo")> _
    Public Property VencPsicologo As Double 
	  
		Get
            ' A null VencPsicologo reads as 0.0; VencPsicologoHasValue tells null from zero.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.VencPsicologo) Is Nothing Then
                Return Nothing
            Else
                ' A stored amount is unwrapped and returned unchanged.
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.VencPsicologo)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the Double as given. VencPsicologo, SegSocialPsicologo and SeguroPsicologo
            ' are written independently of one another.
            SetColumnValue(Columns.VencPsicologo, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property VencPsicologoHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.VencPsicologo) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.VencPsicologo)
            If Not value Then
                SetColumnValue(Columns.VencPsicologo, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null VencPsicologo is replaced by 0.
                SetColumnValue(Columns.VencPsicologo, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("SegSocialPsicologo")> _
    Public Property SegSocialPsicologo As Double 
	  
		Get
            ' A null SegSocialPsicologo reads as 0.0.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SegSocialPsicologo) Is Nothing Then
                ' In the null branch the result is 0.0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SegSocialPsicologo)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the amount with no check against VencPsicologo.
            SetColumnValue(Columns.SegSocialPsicologo, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property SegSocialPsicologoHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.SegSocialPsicologo) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.SegSocialPsicologo)
            If Not value Then
                SetColumnValue(Columns.SegSocialPsicologo, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null SegSocialPsicologo is replaced by 0.
                SetColumnValue(Columns.SegSocialPsicologo, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("SeguroPsicologo")> _
    Public Property SeguroPsicologo As Double 
	  
		Get
            ' A null SeguroPsicologo reads as 0.0.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SeguroPsicologo) Is Nothing Then
                ' In the null branch the result is 0.0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SeguroPsicologo)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the amount as given.
            SetColumnValue(Columns.SeguroPsicologo, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property SeguroPsicologoHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.SeguroPsicologo) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.SeguroPsicologo)
            If Not value Then
                SetColumnValue(Columns.SeguroPsicologo, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null SeguroPsicologo is replaced by 0.
                SetColumnValue(Columns.SeguroPsicologo, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("CantinaPropria")> _
    Public Property CantinaPropria As Boolean 
	  
		Get
            ' A null CantinaPropria reads as False, the same as a stored False. Only
            ' CantinaPropriaHasValue shows whether the flag was ever set.
            If Me.GetColumnValue(Of System.Nullable(Of Boolean))(Columns.CantinaPropria) Is Nothing Then
                ' Return False gives the same result that Return Nothing would give for a Boolean,
                ' so the null case reads as False.
                Return False
            Else
                ' Unwraps the stored Nullable(Of Boolean), so a stored True comes back True.
                Return Me.GetColumnValue(Of System.Nullable(Of Boolean))(Columns.CantinaPropria)
            End If

		End Get
        Set(ByVal value As Boolean)
            ' Writes a plain Boolean, so CantinaPropria cannot be cleared through this setter;
            ' only CantinaPropriaHasValue = False does that.
            SetColumnValue(Columns.CantinaPropria, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property CantinaPropriaHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Boolean))(Columns.CantinaPropria) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Boolean) = GetColumnValue(Of System.Nullable(Of Boolean))(Columns.CantinaPropria)
            ' Suppose the column is null. Setting True stores False, so CantinaPropria still reads
            ' False, but CantinaPropriaHasValue now reads True.
            If Not value Then
                SetColumnValue(Columns.CantinaPropria, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' For Boolean columns the placeholder written when HasValue becomes True is False
                ' rather than 0.
                SetColumnValue(Columns.CantinaPropria, False)
            End If
        End Set
    End Property
  
    <XmlAttribute("VencCantina")> _
    Public Property VencCantina As Double 
	  
		Get
            ' A null VencCantina reads as 0.0. It is kept whatever CantinaPropria or NaoTemCantina
            ' say; this class does not clear it.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.VencCantina) Is Nothing Then
                ' In the null branch the result is 0.0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.VencCantina)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the amount whatever the two cantina flags hold.
            SetColumnValue(Columns.VencCantina, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property VencCantinaHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.VencCantina) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.VencCantina)
            If Not value Then
                SetColumnValue(Columns.VencCantina, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null VencCantina is replaced by 0.
                SetColumnValue(Columns.VencCantina, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("SegSocialCantina")> _
    Public Property SegSocialCantina As Double 
	  
		Get
            ' A null SegSocialCantina reads as 0.0.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SegSocialCantina) Is Nothing Then
                ' In the null branch the result is 0.0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SegSocialCantina)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the amount as given.
            SetColumnValue(Columns.SegSocialCantina, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property SegSocialCantinaHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.SegSocialCantina) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.SegSocialCantina)
            If Not value Then
                SetColumnValue(Columns.SegSocialCantina, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null SegSocialCantina is replaced by 0.
                SetColumnValue(Columns.SegSocialCantina, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("SeguroCantina")> _
    Public Property SeguroCantina As Double 
	  
		Get
            ' A null SeguroCantina reads as 0.0.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SeguroCantina) Is Nothing Then
                ' In the null branch the result is 0.0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.SeguroCantina)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the amount as given.
            SetColumnValue(Columns.SeguroCantina, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property SeguroCantinaHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.SeguroCantina) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.SeguroCantina)
            If Not value Then
                SetColumnValue(Columns.SeguroCantina, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null SeguroCantina is replaced by 0.
                SetColumnValue(Columns.SeguroCantina, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("PrecoRefeicao")> _
    Public Property PrecoRefeicao As Double 
	  
		Get
            ' A null meal price reads as 0.0, so a price of zero and a missing price look the
            ' same; check PrecoRefeicaoHasValue.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.PrecoRefeicao) Is Nothing Then
                ' PrecoRefeicao and NumeroAlunos are separate columns. A product built from them,
                ' such as 2.5 × 320 = 800, comes out as 0 when either one is null, because null
                ' reads as 0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.PrecoRefeicao)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the price with no lower bound, so 0.0 or a negative value is kept as given.
            SetColumnValue(Columns.PrecoRefeicao, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property PrecoRefeicaoHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.PrecoRefeicao) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.PrecoRefeicao)
            If Not value Then
                SetColumnValue(Columns.PrecoRefeicao, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null PrecoRefeicao is replaced by 0.
                SetColumnValue(Columns.PrecoRefeicao, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("NumeroAlunos")> _
    Public Property NumeroAlunos As Integer 
	  
		Get
            ' A null pupil count reads as 0, the same as a stored count of zero.
            If Me.GetColumnValue(Of System.Nullable(Of Integer))(Columns.NumeroAlunos) Is Nothing Then
                ' In the null branch the Integer result is 0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Integer))(Columns.NumeroAlunos)
            End If

		End Get
        Set(ByVal value As Integer)
            ' Any Integer, negatives included, is stored as the count.
            SetColumnValue(Columns.NumeroAlunos, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property NumeroAlunosHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Integer))(Columns.NumeroAlunos) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.NumeroAlunos)
            If Not value Then
                SetColumnValue(Columns.NumeroAlunos, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null NumeroAlunos is replaced by 0.
                SetColumnValue(Columns.NumeroAlunos, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("ValorGlobal")> _
    Public Property ValorGlobal As Double 
	  
		Get
            ' A null ValorGlobal reads as 0.0. The class does not compute it from the other
            ' amounts; it is stored as given.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorGlobal) Is Nothing Then
                ' In the null branch the result is 0.0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorGlobal)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the caller's figure whatever the other amount columns hold.
            SetColumnValue(Columns.ValorGlobal, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property ValorGlobalHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorGlobal) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorGlobal)
            If Not value Then
                SetColumnValue(Columns.ValorGlobal, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null ValorGlobal is replaced by 0.
                SetColumnValue(Columns.ValorGlobal, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("ValorContrato")> _
    Public Property ValorContrato As Double 
	  
		Get
            ' A null ValorContrato reads as 0.0.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorContrato) Is Nothing Then
                ' In the null branch the result is 0.0, so ValorContrato − ValorPago, for example
                ' 10000 − 2500 = 7500, turns into −2500 when ValorContrato is null.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorContrato)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the amount as given.
            SetColumnValue(Columns.ValorContrato, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property ValorContratoHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorContrato) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorContrato)
            If Not value Then
                SetColumnValue(Columns.ValorContrato, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null ValorContrato is replaced by 0.
                SetColumnValue(Columns.ValorContrato, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("ValorPago")> _
    Public Property ValorPago As Double 
	  
		Get
            ' A null ValorPago reads as 0.0. No comparison with ValorContrato is made here.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorPago) Is Nothing Then
                ' In the null branch the result is 0.0, so ValorContrato − ValorPago gives the
                ' full contract value when ValorPago is null: 10000 − 0 = 10000.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorPago)
            End If

		End Get
        Set(ByVal value As Double)
            ' Replaces the stored amount; nothing is added to the previous value.
            SetColumnValue(Columns.ValorPago, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property ValorPagoHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorPago) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorPago)
            If Not value Then
                SetColumnValue(Columns.ValorPago, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null ValorPago is replaced by 0.
                SetColumnValue(Columns.ValorPago, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("ValorAditamento")> _
    Public Property ValorAditamento As Double 
	  
		Get
            ' A null ValorAditamento reads as 0.0.
            If Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorAditamento) Is Nothing Then
                ' In the null branch the result is 0.0.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorAditamento)
            End If

		End Get
        Set(ByVal value As Double)
            ' Stores the amount as given, separately from ValorContrato.
            SetColumnValue(Columns.ValorAditamento, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property ValorAditamentoHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorAditamento) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.ValorAditamento)
            If Not value Then
                SetColumnValue(Columns.ValorAditamento, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null ValorAditamento is replaced by 0.
                SetColumnValue(Columns.ValorAditamento, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("CreatedOn")> _
    Public Property CreatedOn As DateTime 
	  
		Get
            ' The nullable read is done twice, once here for the null test and once in the Else
            ' branch.
            If Me.GetColumnValue(Of System.Nullable(Of DateTime))(Columns.CreatedOn) Is Nothing Then
                ' A null CreatedOn reads as 1 January 1900, not DateTime.MinValue. Code that
                ' compares against that date is really testing for null, and a genuine 1900-01-01
                ' value cannot be told apart without CreatedOnHasValue.
                Return New DateTime(1900, 1, 1)
            Else
                ' A stored date is unwrapped from Nullable(Of DateTime) and returned unchanged.
                Return Me.GetColumnValue(Of System.Nullable(Of DateTime))(Columns.CreatedOn)
            End If

		End Get
        Set(ByVal value As DateTime)
            ' Stores the date as given; after this the getter returns it rather than the 1900
            ' placeholder.
            SetColumnValue(Columns.CreatedOn, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property CreatedOnHasValue() As Boolean
        Get
            ' Tests the same nullable read as the getter, so it is False exactly when the
            ' 1900-01-01 that CreatedOn shows stands for null.
            If GetColumnValue(Of System.Nullable(Of DateTime))(Columns.CreatedOn) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of DateTime) = GetColumnValue(Of System.Nullable(Of DateTime))(Columns.CreatedOn)
            If Not value Then
                SetColumnValue(Columns.CreatedOn, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Setting True on a null column stores the same 1900-01-01 placeholder that the
                ' getter returns for null. After that the column is no longer null, but it reads
                ' the same as before.
                SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property
  
    ''' <summary>
    ''' The XmlSerializer leaves out an attribute whose string is Nothing rather than writing a
    ''' placeholder, so a null CreatedBy is simply absent from the XML.
    ''' </summary>
    <XmlAttribute("CreatedBy")> _
    Public Property CreatedBy As String 
	  
		Get
			' Unlike the value-type properties, this returns the stored string directly, with no
			' placeholder for null.
			Return GetColumnValue(Of String)(Columns.CreatedBy)
		End Get
		Set(ByVal value as String)
			' No length check is made here: a string longer than the 50 characters declared for
			' CreatedBy reaches SetColumnValue unchanged.
			SetColumnValue(Columns.CreatedBy, value)
        End Set
    End Property
  
    <XmlAttribute("ModifiedOn")> _
    Public Property ModifiedOn As DateTime 
	  
		Get
            If Me.GetColumnValue(Of System.Nullable(Of DateTime))(Columns.ModifiedOn) Is Nothing Then
                ' A null ModifiedOn reads as 1 January 1900, the same placeholder used for
                ' CreatedOn.
                Return New DateTime(1900, 1, 1)
            Else
                ' A stored date is unwrapped and returned as is.
                Return Me.GetColumnValue(Of System.Nullable(Of DateTime))(Columns.ModifiedOn)
            End If

		End Get
        Set(ByVal value As DateTime)
            ' Stores the caller's date. Insert and Update both pass their ModifiedOn argument
            ' through here.
            SetColumnValue(Columns.ModifiedOn, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property ModifiedOnHasValue() As Boolean
        Get
            ' False only for a null ModifiedOn. A stored 1900-01-01 gives True even though it
            ' reads the same as null.
            If GetColumnValue(Of System.Nullable(Of DateTime))(Columns.ModifiedOn) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of DateTime) = GetColumnValue(Of System.Nullable(Of DateTime))(Columns.ModifiedOn)
            If Not value Then
                SetColumnValue(Columns.ModifiedOn, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' On a null column this stores 1900-01-01; on a column that already has a date it
                ' changes nothing.
                SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property
  
    ''' <summary>
    ''' Neither string column has a HasValue companion. The string itself is returned, so callers
    ''' test it directly.
    ''' </summary>
    <XmlAttribute("ModifiedBy")> _
    Public Property ModifiedBy As String 
	  
		Get
			' Returns the stored string directly, with no placeholder for null.
			Return GetColumnValue(Of String)(Columns.ModifiedBy)
		End Get
		Set(ByVal value as String)
			' Nothing may be passed and is handed to SetColumnValue as is. Update passes
			' varModifiedBy through here.
			SetColumnValue(Columns.ModifiedBy, value)
        End Set
    End Property
  
    <XmlAttribute("NaoTemCantina")> _
    Public Property NaoTemCantina As Boolean 
	  
		Get
            ' A null NaoTemCantina reads as False, the same as a stored False.
            If Me.GetColumnValue(Of System.Nullable(Of Boolean))(Columns.NaoTemCantina) Is Nothing Then
                ' Return False is the null case, matching CantinaPropria's getter.
                Return False
            Else
                ' Unwraps the stored Nullable(Of Boolean), so a stored True returns True.
                Return Me.GetColumnValue(Of System.Nullable(Of Boolean))(Columns.NaoTemCantina)
            End If

		End Get
        Set(ByVal value As Boolean)
            ' Assigning False stores a real False. After that, NaoTemCantinaHasValue is True, even
            ' though the getter reads the same as it did for null.
            SetColumnValue(Columns.NaoTemCantina, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property NaoTemCantinaHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Boolean))(Columns.NaoTemCantina) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Boolean) = GetColumnValue(Of System.Nullable(Of Boolean))(Columns.NaoTemCantina)
            If Not value Then
                SetColumnValue(Columns.NaoTemCantina, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Setting True on a null column stores False; an existing True or False is kept.
                SetColumnValue(Columns.NaoTemCantina, False)
            End If
        End Set
    End Property
  
    <XmlAttribute("TotalRefeicoesEscalaoA")> _
    Public Property TotalRefeicoesEscalaoA As Integer 
	  
		Get
            ' A null meal count for group A reads as 0; TotalRefeicoesEscalaoAHasValue tells null
            ' from zero.
            If Me.GetColumnValue(Of System.Nullable(Of Integer))(Columns.TotalRefeicoesEscalaoA) Is Nothing Then
                ' In the null branch the Integer result is 0.
                Return Nothing
            Else
                ' A stored count is unwrapped and returned unchanged; 120 comes back as 120.
                Return Me.GetColumnValue(Of System.Nullable(Of Integer))(Columns.TotalRefeicoesEscalaoA)
            End If

		End Get
        Set(ByVal value As Integer)
            ' Any Integer is stored as the count, with no check against TotalRefeicoesEscalaoB.
            SetColumnValue(Columns.TotalRefeicoesEscalaoA, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property TotalRefeicoesEscalaoAHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Integer))(Columns.TotalRefeicoesEscalaoA) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.TotalRefeicoesEscalaoA)
            If Not value Then
                SetColumnValue(Columns.TotalRefeicoesEscalaoA, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null TotalRefeicoesEscalaoA is replaced by 0.
                SetColumnValue(Columns.TotalRefeicoesEscalaoA, 0)
            End If
        End Set
    End Property
  
    <XmlAttribute("TotalRefeicoesEscalaoB")> _
    Public Property TotalRefeicoesEscalaoB As Integer 
	  
		Get
            ' A null meal count for group B reads as 0. The two group counts are stored
            ' separately, and no total is kept in this class.
            If Me.GetColumnValue(Of System.Nullable(Of Integer))(Columns.TotalRefeicoesEscalaoB) Is Nothing Then
                ' In the null branch the result is 0, so A + B, for example 120 + 80 = 200, gives
                ' 120 when B is null.
                Return Nothing
            Else
                Return Me.GetColumnValue(Of System.Nullable(Of Integer))(Columns.TotalRefeicoesEscalaoB)
            End If

		End Get
        Set(ByVal value As Integer)
            ' Stores the count as given.
            SetColumnValue(Columns.TotalRefeicoesEscalaoB, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property TotalRefeicoesEscalaoBHasValue() As Boolean
        Get
            If GetColumnValue(Of System.Nullable(Of Integer))(Columns.TotalRefeicoesEscalaoB) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim oVal As System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.TotalRefeicoesEscalaoB)
            If Not value Then
                SetColumnValue(Columns.TotalRefeicoesEscalaoB, Nothing)
            ElseIf value And Not oVal.HasValue Then
                ' Only a null TotalRefeicoesEscalaoB is replaced by 0.
                SetColumnValue(Columns.TotalRefeicoesEscalaoB, 0)
            End If
        End Set
    End Property
   
#End Region
    
#Region "Inserts and Updates"
	
    ''' <summary>
    ''' Inserts a record, can be used with the Object Data Source
    ''' </summary>
    Public Shared Sub Insert(varFk_Escola As Integer,varAnoCivil As Integer,varVencimentosAnual As Double,varVencimentosMes As Double,varSubRefeicaoAnual As Double,varSubRefeicaoMes As Double,varSegurancaSocial As Double,varCGASetDez As Double,varCGAJanAgo As Double,varSeguros As Double,varDespesasFunc As Double,varVencPsicologo As Double,varSegSocialPsicologo As Double,varSeguroPsicologo As Double,varCantinaPropria As Boolean,varVencCantina As Double,varSegSocialCantina As Double,varSeguroCantina As Double,varPrecoRefeicao As Double,varNumeroAlunos As Integer,varValorGlobal As Double,varValorContrato As Double,varValorPago As Double,varValorAditamento As Double,varCreatedOn As DateTime,varCreatedBy As String,varModifiedOn As DateTime,varModifiedBy As String,varNaoTemCantina As Boolean,varTotalRefeicoesEscalaoA As Integer,varTotalRefeicoesEscalaoB As Integer)
	    ' The primary key is left unset because the column is auto-increment. Every other
	    ' parameter is a non-nullable value type, so Insert never writes null to those columns; a
	    ' caller with no value passes 0, False or a date, and that is what gets stored. Only
	    ' CreatedBy and ModifiedBy can be passed as Nothing.
	    Dim item As New MapaApuramentoMISI()
	    
		' Each assignment goes through the typed property setter, which calls SetColumnValue with
		' the name from Columns. The order of the assignments does not matter, because each one
		' touches a single column.
		item.Fk_Escola = varFk_Escola
		
		' AnoCivil is stored as given. Passing 0 stores 0, and AnoCivilHasValue reads True
		' afterwards.
		item.AnoCivil = varAnoCivil
		
		' All Double amounts from here on are written without any range or sign check.
		item.VencimentosAnual = varVencimentosAnual
		
		item.VencimentosMes = varVencimentosMes
		
		item.SubRefeicaoAnual = varSubRefeicaoAnual
		
		item.SubRefeicaoMes = varSubRefeicaoMes
		
		item.SegurancaSocial = varSegurancaSocial
		
		item.CGASetDez = varCGASetDez
		
		item.CGAJanAgo = varCGAJanAgo
		
		item.Seguros = varSeguros
		
		item.DespesasFunc = varDespesasFunc
		
		item.VencPsicologo = varVencPsicologo
		
		item.SegSocialPsicologo = varSegSocialPsicologo
		
		item.SeguroPsicologo = varSeguroPsicologo
		
		' CantinaPropria is assigned a plain Boolean, so after Insert it is False or True and
		' never null.
		item.CantinaPropria = varCantinaPropria
		
		item.VencCantina = varVencCantina
		
		item.SegSocialCantina = varSegSocialCantina
		
		item.SeguroCantina = varSeguroCantina
		
		' PrecoRefeicao and NumeroAlunos are stored independently; Insert derives nothing from
		' them.
		item.PrecoRefeicao = varPrecoRefeicao
		
		item.NumeroAlunos = varNumeroAlunos
		
		item.ValorGlobal = varValorGlobal
		
		item.ValorContrato = varValorContrato
		
		item.ValorPago = varValorPago
		
		item.ValorAditamento = varValorAditamento
		
		' The dates passed are stored as given; a caller that wants the 1900 placeholder must pass
		' it explicitly.
		item.CreatedOn = varCreatedOn
		
		item.CreatedBy = varCreatedBy
		
		' ModifiedOn is set at insert time too. A caller that passes the same value as CreatedOn
		' gets matching dates.
		item.ModifiedOn = varModifiedOn
		
		item.ModifiedBy = varModifiedBy
		
		' Likewise never null after Insert; a caller with no answer stores False.
		item.NaoTemCantina = varNaoTemCantina
		
		item.TotalRefeicoesEscalaoA = varTotalRefeicoesEscalaoA
		
		' This is the last of the 31 data columns. Every one except the key has now been assigned.
		item.TotalRefeicoesEscalaoB = varTotalRefeicoesEscalaoB
		
	    ' HttpContext.Current is Nothing outside a web request, for example on a background
	    ' thread. In that case the name comes from the thread's principal instead.
	    If System.Web.HttpContext.Current IsNot Nothing Then
            ' Save receives the request user's identity name, and the insert happens in this call.
            ' Insert is a Sub and the item is local, so the generated key is not handed back to
            ' the caller.
            item.Save(System.Web.HttpContext.Current.User.Identity.Name)
        Else
	        ' Thread.CurrentPrincipal supplies the name when there is no request, for example in a
	        ' console tool or a scheduled job.
	        item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub
    
    ''' <summary>
    ''' Updates a record, can be used with the Object Data Source
    ''' </summary>
    Public Shared Sub Update(varPk_MapaApuramentoMISI As Integer,varFk_Escola As Integer,varAnoCivil As Integer,varVencimentosAnual As Double,varVencimentosMes As Double,varSubRefeicaoAnual As Double,varSubRefeicaoMes As Double,varSegurancaSocial As Double,varCGASetDez As Double,varCGAJanAgo As Double,varSeguros As Double,varDespesasFunc As Double,varVencPsicologo As Double,varSegSocialPsicologo As Double,varSeguroPsicologo As Double,varCantinaPropria As Boolean,varVencCantina As Double,varSegSocialCantina As Double,varSeguroCantina As Double,varPrecoRefeicao As Double,varNumeroAlunos As Integer,varValorGlobal As Double,varValorContrato As Double,varValorPago As Double,varValorAditamento As Double,varCreatedOn As DateTime,varCreatedBy As String,varModifiedOn As DateTime,varModifiedBy As String,varNaoTemCantina As Boolean,varTotalRefeicoesEscalaoA As Integer,varTotalRefeicoesEscalaoB As Integer)
        ' Update builds a fresh object and never reads the existing row, so the values passed here
        ' are the only ones the record holds. Callers must supply every column as it should end
        ' up, including CreatedOn and CreatedBy, because nothing is copied back from the database
        ' first.
        Dim item As New MapaApuramentoMISI()
        
	    ' The key selects the row to update; it is the only value that is not written as data.
	    item.Pk_MapaApuramentoMISI = varPk_MapaApuramentoMISI
	    
		' As in Insert, each assignment writes one column through its typed setter, so every
		' nullable value column ends up non-null after Update.
		item.Fk_Escola = varFk_Escola
        item.AnoCivil = varAnoCivil
        item.VencimentosAnual = varVencimentosAnual
        item.VencimentosMes = varVencimentosMes
        item.SubRefeicaoAnual = varSubRefeicaoAnual
        item.SubRefeicaoMes = varSubRefeicaoMes
        item.SegurancaSocial = varSegurancaSocial
        item.CGASetDez = varCGASetDez
        item.CGAJanAgo = varCGAJanAgo
        item.Seguros = varSeguros
        item.DespesasFunc = varDespesasFunc
        item.VencPsicologo = varVencPsicologo
        item.SegSocialPsicologo = varSegSocialPsicologo
        item.SeguroPsicologo = varSeguroPsicologo
        ' CantinaPropria is written from a plain Boolean, so Update can never set it back to null.
        item.CantinaPropria = varCantinaPropria
        item.VencCantina = varVencCantina
        item.SegSocialCantina = varSegSocialCantina
        item.SeguroCantina = varSeguroCantina
        ' PrecoRefeicao is replaced outright, with no comparison against the stored price.
        item.PrecoRefeicao = varPrecoRefeicao
        item.NumeroAlunos = varNumeroAlunos
        item.ValorGlobal = varValorGlobal
        item.ValorContrato = varValorContrato
        ' ValorPago is replaced outright; Update adds nothing to the amount already stored.
        item.ValorPago = varValorPago
        item.ValorAditamento = varValorAditamento
        ' CreatedOn is written on every update, so passing a new date here replaces the original
        ' creation date.
        item.CreatedOn = varCreatedOn
        ' CreatedBy is also overwritten on update with whatever the caller passes, including
        ' Nothing.
        item.CreatedBy = varCreatedBy
        ' ModifiedOn is exactly the caller's value; this method does not put the current time in
        ' it.
        item.ModifiedOn = varModifiedOn
        ' ModifiedBy is passed through as given, and it is separate from the user name handed to
        ' Save below.
        item.ModifiedBy = varModifiedBy
        item.NaoTemCantina = varNaoTemCantina
        item.TotalRefeicoesEscalaoA = varTotalRefeicoesEscalaoA
        ' With this last assignment all 31 data columns are set, so the object holds a complete
        ' row for Save.
        item.TotalRefeicoesEscalaoB = varTotalRefeicoesEscalaoB
        
	    ' Marking the item as not new makes Save update the row whose key is
	    ' varPk_MapaApuramentoMISI rather than insert a new one. The primary key must therefore be
	    ' set before this line, as it is above.
	    item.IsNew = False
	    
	    ' Same choice of user name as in Insert: the request user when there is a web request,
	    ' otherwise the thread principal.
	    If System.Web.HttpContext.Current IsNot Nothing Then
            ' Save runs as an update of the row keyed by varPk_MapaApuramentoMISI, using the
            ' request user's name.
            item.Save(System.Web.HttpContext.Current.User.Identity.Name)
        Else
	        ' When there is no request, the thread principal's name is used, as in Insert.
	        item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub
	
#End Region

#Region "Typed Columns"
		
      
        ''' <summary>
        ''' Shared accessors for the column definitions, for building queries without repeating the
        ''' name strings.
        ''' </summary>
        Public Shared ReadOnly Property Pk_MapaApuramentoMISIColumn() As TableSchema.TableColumn
          
            Get
                ' Each typed column accessor picks its column by position, so these indexes must
                ' follow the order of the Add calls in GetTableSchema. That order runs from 0 for
                ' the primary key to 31 for TotalRefeicoesEscalaoB. Adding or moving a column
                ' anywhere but the end shifts every index after it.
                Return Schema.Columns(0)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
          
            Get
                ' Index 1 is the second Add in GetTableSchema, FK_Escola. Going through Schema
                ' means that reading this before any record exists still builds the schema first.
                Return Schema.Columns(1)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
          
            Get
                ' Index 2 is AnoCivil, the third Add.
                Return Schema.Columns(2)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property VencimentosAnualColumn() As TableSchema.TableColumn
          
            Get
                ' Index 3 is VencimentosAnual.
                Return Schema.Columns(3)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property VencimentosMesColumn() As TableSchema.TableColumn
          
            Get
                ' Index 4 is VencimentosMes.
                Return Schema.Columns(4)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property SubRefeicaoAnualColumn() As TableSchema.TableColumn
          
            Get
                ' Index 5 is SubRefeicaoAnual.
                Return Schema.Columns(5)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property SubRefeicaoMesColumn() As TableSchema.TableColumn
          
            Get
                ' Index 6 is SubRefeicaoMes.
                Return Schema.Columns(6)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property SegurancaSocialColumn() As TableSchema.TableColumn
          
            Get
                ' Index 7 is SegurancaSocial.
                Return Schema.Columns(7)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property CGASetDezColumn() As TableSchema.TableColumn
          
            Get
                ' Index 8 is CGASetDez.
                Return Schema.Columns(8)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property CGAJanAgoColumn() As TableSchema.TableColumn
          
            Get
                ' Index 9 is CGAJanAgo.
                Return Schema.Columns(9)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property SegurosColumn() As TableSchema.TableColumn
          
            Get
                ' Index 10 is Seguros.
                Return Schema.Columns(10)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property DespesasFuncColumn() As TableSchema.TableColumn
          
            Get
                ' Index 11 is DespesasFunc.
                Return Schema.Columns(11)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property VencPsicologoColumn() As TableSchema.TableColumn
          
            Get
                ' Index 12 is VencPsicologo.
                Return Schema.Columns(12)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property SegSocialPsicologoColumn() As TableSchema.TableColumn
          
            Get
                ' Index 13 is SegSocialPsicologo.
                Return Schema.Columns(13)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property SeguroPsicologoColumn() As TableSchema.TableColumn
          
            Get
                ' Index 14 is SeguroPsicologo.
                Return Schema.Columns(14)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property CantinaPropriaColumn() As TableSchema.TableColumn
          
            Get
                ' Index 15 is CantinaPropria.
                Return Schema.Columns(15)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property VencCantinaColumn() As TableSchema.TableColumn
          
            Get
                ' Index 16 is VencCantina.
                Return Schema.Columns(16)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property SegSocialCantinaColumn() As TableSchema.TableColumn
          
            Get
                ' Index 17 is SegSocialCantina.
                Return Schema.Columns(17)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property SeguroCantinaColumn() As TableSchema.TableColumn
          
            Get
                ' Index 18 is SeguroCantina.
                Return Schema.Columns(18)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property PrecoRefeicaoColumn() As TableSchema.TableColumn
          
            Get
                ' Index 19 is PrecoRefeicao.
                Return Schema.Columns(19)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property NumeroAlunosColumn() As TableSchema.TableColumn
          
            Get
                ' Index 20 is NumeroAlunos.
                Return Schema.Columns(20)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property ValorGlobalColumn() As TableSchema.TableColumn
          
            Get
                ' Index 21 is ValorGlobal.
                Return Schema.Columns(21)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property ValorContratoColumn() As TableSchema.TableColumn
          
            Get
                ' Index 22 is ValorContrato.
                Return Schema.Columns(22)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property ValorPagoColumn() As TableSchema.TableColumn
          
            Get
                ' Index 23 is ValorPago.
                Return Schema.Columns(23)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property ValorAditamentoColumn() As TableSchema.TableColumn
          
            Get
                ' Index 24 is ValorAditamento.
                Return Schema.Columns(24)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
          
            Get
                ' Index 25 is CreatedOn, the first of the four audit columns.
                Return Schema.Columns(25)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
          
            Get
                ' Index 26 is CreatedBy.
                Return Schema.Columns(26)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
          
            Get
                ' Index 27 is ModifiedOn.
                Return Schema.Columns(27)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
          
            Get
                ' Index 28 is ModifiedBy.
                Return Schema.Columns(28)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property NaoTemCantinaColumn() As TableSchema.TableColumn
          
            Get
                ' Index 29 is NaoTemCantina, added after the audit columns rather than beside
                ' CantinaPropria.
                Return Schema.Columns(29)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property TotalRefeicoesEscalaoAColumn() As TableSchema.TableColumn
          
            Get
                ' Index 30 is TotalRefeicoesEscalaoA.
                Return Schema.Columns(30)
            End Get
        
        End Property
        
        
        Public Shared ReadOnly Property TotalRefeicoesEscalaoBColumn() As TableSchema.TableColumn
          
            Get
                ' Index 31 is TotalRefeicoesEscalaoB, the last Add, so the collection holds 32
                ' columns.
                Return Schema.Columns(31)
            End Get
        
        End Property
        
    
#End Region

#Region "Columns Struct"

    ''' <summary>
    ''' Column name constants used by every property getter and setter, and by LoadByParam callers.
    ''' </summary>
    Public Structure Columns
       ''' <summary>
       ''' A VB Structure must declare at least one instance field, and x is that field. Every other
       ''' member is Shared, so Columns is used by type name and never needs an instance.
       ''' </summary>
       Dim x As Integer

        ''' <summary>
        ''' Each string must equal the ColumnName given in GetTableSchema, character for character.
        ''' The database names start with PK_ and FK_ in capitals, while the property names use Pk_
        ''' and Fk_.
        ''' </summary>
        Public Shared Pk_MapaApuramentoMISI As String = "PK_MapaApuramentoMISI"
        ''' <summary>
        ''' This name is used both by the Fk_Escola property pair and by any lookup by school key,
        ''' for example New MapaApuramentoMISI(Columns.Fk_Escola, 7).
        ''' </summary>
        Public Shared Fk_Escola As String = "FK_Escola"
        ''' <summary>
        ''' From here on, each name is spelled the same in the database, in the property and in the
        ''' XML attribute.
        ''' </summary>
        Public Shared AnoCivil As String = "AnoCivil"
        ''' <summary>
        ''' These are Shared fields rather than Const values, so each property reads the current
        ''' string every time it is called.
        ''' </summary>
        Public Shared VencimentosAnual As String = "VencimentosAnual"
        Public Shared VencimentosMes As String = "VencimentosMes"
        Public Shared SubRefeicaoAnual As String = "SubRefeicaoAnual"
        Public Shared SubRefeicaoMes As String = "SubRefeicaoMes"
        Public Shared SegurancaSocial As String = "SegurancaSocial"
        Public Shared CGASetDez As String = "CGASetDez"
        Public Shared CGAJanAgo As String = "CGAJanAgo"
        Public Shared Seguros As String = "Seguros"
        Public Shared DespesasFunc As String = "DespesasFunc"
        Public Shared VencPsicologo As String = "VencPsicologo"
        Public Shared SegSocialPsicologo As String = "SegSocialPsicologo"
        Public Shared SeguroPsicologo As String = "SeguroPsicologo"
        ''' <summary>
        ''' The two Boolean columns, CantinaPropria here and NaoTemCantina further down, are looked
        ''' up by these plain names.
        ''' </summary>
        Public Shared CantinaPropria As String = "CantinaPropria"
        Public Shared VencCantina As String = "VencCantina"
        Public Shared SegSocialCantina As String = "SegSocialCantina"
        Public Shared SeguroCantina As String = "SeguroCantina"
        Public Shared PrecoRefeicao As String = "PrecoRefeicao"
        Public Shared NumeroAlunos As String = "NumeroAlunos"
        Public Shared ValorGlobal As String = "ValorGlobal"
        Public Shared ValorContrato As String = "ValorContrato"
        Public Shared ValorPago As String = "ValorPago"
        Public Shared ValorAditamento As String = "ValorAditamento"
        ''' <summary>
        ''' CreatedOn, CreatedBy, ModifiedOn and ModifiedBy are the four audit names. Insert and
        ''' Update write all four from their parameters.
        ''' </summary>
        Public Shared CreatedOn As String = "CreatedOn"
        Public Shared CreatedBy As String = "CreatedBy"
        Public Shared ModifiedOn As String = "ModifiedOn"
        Public Shared ModifiedBy As String = "ModifiedBy"
        Public Shared NaoTemCantina As String = "NaoTemCantina"
        Public Shared TotalRefeicoesEscalaoA As String = "TotalRefeicoesEscalaoA"
        ''' <summary>
        ''' This is the last of the 32 names, one for each Add in GetTableSchema. A new column needs
        ''' an entry here, a property pair, a typed accessor and an Add placed at the end, so that
        ''' no existing index shifts.
        ''' </summary>
        Public Shared TotalRefeicoesEscalaoB As String = "TotalRefeicoesEscalaoB"
    End Structure
    
#End Region
End Class
End Namespace
