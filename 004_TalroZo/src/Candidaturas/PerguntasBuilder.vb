' Builds the default question configuration lists for an application form, one list per section:
' candidate, father, mother, guardian and school data. Nested classes hold fixed UID strings per
' section. Each person builder copies its section's UIDs into shared private fields, blanking the
' ones that section does not use, and then calls GetPerguntasBase, which reads those fields to
' build a common template of twenty questions stamped with the current section, Inovar and a
' running Ordem. The caller then drops every question whose UID is blank and adds its own extra
' questions; the candidate and guardian builders also renumber Ordem. Because the section state
' travels through shared fields, GetPerguntasBase gives a meaningful result only right after a
' public builder has assigned them.
Namespace Candidaturas

''' <summary>
''' Holds only shared members, so callers use it without an instance. Every public function builds
''' and returns a new list on each call, so callers can change the returned items without affecting
''' later calls.
''' </summary>
Public Class PerguntasBuilder

    ''' <summary>
    ''' UIDs of the candidate section. GetPerguntasCandidato copies most of them into the ID_
    ''' fields. Sexo is used only for the question that method inserts itself, and ValidadeDocIdent
    ''' is also read directly for the inserted validity question.
    ''' </summary>
    Public Class PerguntasCandidato
        Public Const Nome = "cbbe9b84-758c-4a7d-a4b8-96504e2d7d47"
        Public Const Sexo = "c7c4813c-f3d2-42c7-b38a-d68cfee9d146"
        Public Const Morada = "2193059f-66f8-4093-9fd1-242b36ff6614"
        Public Const CodigoPostal = "5ada7b0e-5da2-4adc-aa02-f8fb9fb18db5"
        Public Const Freguesia = "89227dbf-c2bb-4f1f-8940-96a44548f0a6"
        Public Const Concelho = "8a1bc381-e710-4332-9152-b6988f6538a1"
        Public Const Distrito = "a723d519-15a5-4370-a4f4-096fb550840e"
        Public Const Naturalidade = "22622f4b-d595-41ba-914e-41fbdddc363a"
        Public Const Nacionalidade = "e5286c1e-0da6-4a0c-91e1-8ca199e173f0"
        Public Const DataNascimento = "62210fd3-d04f-43ac-962e-dfc21c4ffa19"
        Public Const TipoDocIdent = "83933e76-d593-4522-bffd-03688b8da4c3"
        Public Const DocIdent = "eeb52263-087c-426c-9f17-f6e3ae9068b0"
        Public Const ValidadeDocIdent = "1df85863-38c6-4656-aa75-6e95bb5e32c5"
        Public Const NIF = "df1fdef6-c871-443d-9dc9-c85c7d3f5679"
        Public Const NumSS = "f395bb8a-39ae-4568-a96b-55356bfc554e"
        Public Const NumeroUtente = "1f5dc65a-5443-40a6-abdd-675b6a062815"
        Public Const Email = "4568231e-eb81-4091-a34d-de93e08cdfe7"
        Public Const Telefone = "0797e2a1-b762-46a3-afe2-250259529155"
        Public Const Telemovel = "841f96ec-ca3f-4a4c-85a2-9fd3c2746dc3"
        ''' <summary>
        ''' Of the person sections, only the candidate defines these two UIDs for the
        ''' district/council/freguesia questions of residence and birthplace. The other builders
        ''' blank the matching fields, so those template questions are removed from their lists.
        ''' </summary>
        Public Const ResidenciaFreguesia = "c4248038-dc8d-4bd6-ba50-b671dbf1eeaf"
        Public Const NaturalidadeFreguesia = "c99c05d7-3e04-4dc1-a0f5-4c240ed261ea"

    End Class

    ''' <summary>
    ''' UIDs of the father section, read only by GetPerguntasPai. There is no document validity UID
    ''' here, and the two freguesia-question fields are blanked by that method.
    ''' </summary>
    Public Class PerguntasPai
        Public Const Nome = "a42b79be-95f2-44a5-9523-9f01d4f77cfb"
        Public Const Morada = "ea586f5e-a679-4e5b-aced-e76dcd4d6fa3"
        Public Const CodigoPostal = "36f0a3d5-c395-4174-83f4-15a58a6541d1"
        Public Const Freguesia = "066647ad-55db-44ab-ad35-1cc70e5462cd"
        Public Const Concelho = "8a03d29d-49cd-4aad-ae7d-018ed72c105f"
        Public Const Distrito = "cf25206d-017f-4908-b874-2ed2b99450d1"
        Public Const Naturalidade = "ba50b545-88c3-433c-a6b0-a81a33dd1d6f"
        Public Const Nacionalidade = "eb18f38c-c4a0-4f2b-a8e5-a09bebb59b16"
        Public Const FormacaoAcademica = "e79aa9e9-82cc-421d-ba08-5dc74cee9b9f"
        Public Const SituacaoEmprego = "48cc869d-e882-495d-af6b-0e30922aa7a7"
        Public Const Profissao = "000672b1-9352-4a5d-a416-e79d65cd1cfe"
        Public Const EntidadeEmpregadora = "5e641cce-0548-42c1-a8d1-810650949440"
        Public Const DataNascimento = "49da41de-e9cd-4e2a-89dd-18b468030a33"
        Public Const TipoDocIdent = "1aa818e7-d2b2-4d97-a7af-8ca50afec24c"
        Public Const DocIdent = "92aad283-9ba2-4c05-ae5e-52a8affe390c"
        Public Const NIF = "d90efae3-541c-40e2-810b-49ca56bd5431"
        Public Const NumSS = "50b7ce25-a9a8-43fd-9bb9-ba0a1bca4da3"
        Public Const NumeroUtente = "61110df6-2123-423e-a5fa-3e7b8320479c"
        Public Const Email = "8eaf8b5e-893c-4c10-9b1c-881b1a2170ff"
        Public Const Telefone = "1d2ef165-6525-4f8c-985a-f8a227eda85b"
        Public Const Telemovel = "a61bc094-8a10-49f6-bec9-c4dd954e4019"
    End Class

    ''' <summary>
    ''' Same set of names as PerguntasPai but with the mother's UIDs, read only by GetPerguntasMae.
    ''' </summary>
    Public Class PerguntasMae
        Public Const Nome = "2999167b-e57e-471c-93c5-5d3e796fcfe5"
        Public Const Morada = "78b3cfff-6d54-4af4-a60e-9174d3002692"
        Public Const CodigoPostal = "acd1d7be-7129-4abe-b46f-c9f909c60114"
        Public Const Freguesia = "d9a1aa81-9adb-4a68-a8cb-ed08c7c2e185"
        Public Const Concelho = "d4493066-c58c-43a2-a8bc-99a931b0c3b4"
        Public Const Distrito = "8fb1800d-dbd8-442d-93c8-5ea5561d08bc"
        Public Const Naturalidade = "c3a7a909-81fc-4534-a4fa-b8b3e9eb97ae"
        Public Const Nacionalidade = "42b477b1-d129-4885-abfc-df346470e290"
        Public Const FormacaoAcademica = "ca1ca123-607d-4013-aea5-4cce014762ff"
        Public Const SituacaoEmprego = "6294db23-a8f7-4ec7-89e3-ca530d6f2b3c"
        Public Const Profissao = "51d3a541-a3da-4108-806e-11b120f9a2fd"
        Public Const EntidadeEmpregadora = "86d04d24-0093-4097-9b88-57694c82dec3"
        Public Const DataNascimento = "5ef43a76-d298-4e4b-b86c-4272ce277b98"
        Public Const TipoDocIdent = "55eb5f12-ae5f-4a71-af52-b6cbfb96f8bd"
        Public Const DocIdent = "016d299f-1bdb-4a59-8c92-0844c8afdbee"
        Public Const NIF = "ab6f5901-5b14-4fe3-8295-6db1e2922016"
        Public Const NumSS = "3878b0b7-3c8a-40a0-a1a1-60aa184afa68"
        Public Const NumeroUtente = "3f965493-e7de-4308-a583-e21e3c3748d9"
        Public Const Email = "711fa3ad-eca8-4985-812b-c40b8e6c652f"
        Public Const Telefone = "a1749fcc-b260-4e77-a403-a84d75b5afbd"
        Public Const Telemovel = "ad72d3bc-021d-4bc4-816f-ef54b0c1072e"
    End Class

    ''' <summary>
    ''' UIDs of the guardian section. It adds Parentesco for the relationship question that
    ''' GetPerguntasEE places at the top of its list.
    ''' </summary>
    Public Class PerguntasEE
        ''' <summary>
        ''' Copied into _seccao by GetPerguntasEE, so it becomes the Seccao of every guardian
        ''' question, the inserted Parentesco question included.
        ''' </summary>
        Public Const NomeSeccao = "Encarregado de educação"

        Public Const Parentesco = "e46f3d54-4b90-4063-b321-336e4031ec60"
        Public Const Nome = "2109bb3c-e183-47e3-98aa-9b6fb987be73"
        Public Const Morada = "4f41374c-13f3-4b2d-a661-0525f773e521"
        Public Const CodigoPostal = "868fc007-9aed-46ac-b2f1-cf893a4ec20c"
        Public Const Freguesia = "dd93d515-1bdc-4e9e-88cf-ebb578473969"
        Public Const Concelho = "b2207602-0f62-4130-8dde-24b8f31e3ddb"
        Public Const Distrito = "4afc8302-ec9f-4b96-a30f-7c348e051a49"
        Public Const Naturalidade = "aa5392bb-e25a-4203-9771-12211e56862a"
        Public Const Nacionalidade = "f8428f1b-53f4-4424-a497-473dcb820791"
        Public Const FormacaoAcademica = "79dc8e5c-d77c-4a20-84b3-f5371882cff4"
        Public Const SituacaoEmprego = "dea82b16-c8de-475c-82be-15a9e7c6085c"
        Public Const Profissao = "5be04655-4416-425c-a56a-d7417561fcb3"
        Public Const EntidadeEmpregadora = "d2ad42ba-a89d-4ecc-91cb-b94f50d78b97"
        Public Const DataNascimento = "d26e5a74-0309-4c32-8f94-ba66c8dc83d6"
        Public Const TipoDocIdent = "3a781aaa-d9e2-41ee-9b67-ab78bd50fd43"
        Public Const DocIdent = "151c016e-b618-4796-9ab5-21dccb7fd4ef"
        Public Const NIF = "f9a19284-91d6-400a-a0d0-4d13e2151b93"
        Public Const NumSS = "290ec0e4-55b3-4382-ba4c-68afbd29d172"
        Public Const NumeroUtente = "a95ede82-aee1-49a8-b303-cd372109e2cb"
        Public Const Email = "4568231e-eb81-4091-a34d-de93e08cdfe7"
        Public Const Telefone = "24e7f849-5d87-48a4-9031-06973b779c09"
        Public Const Telemovel = "0be38ffe-2b6d-40b8-ad0e-4ec7cf8e1f29"

    End Class

    ''' <summary>
    ''' UIDs of the three school questions. GetPerguntasEscolares writes the same three values as
    ''' string literals instead of reading these constants, so a change here has to be repeated
    ''' there for the two to keep matching.
    ''' </summary>
    Public Class PerguntasEscolares
        Public Const IDPerguntaAnoEscolar = "e7dee2e8-a1d7-4a5d-9665-6d02e3b41f61"
        Public Const IDPerguntaAnoLetivo = "72f67bdb-7132-4f76-8553-f387bff7c33a"
        Public Const IDPerguntaDisciplinas = "2ad0afaa-adfe-4328-9c2e-1afcc3baa83b"
    End Class

    ''' <summary>
    ''' Shared state passed from the public person builders to GetPerguntasBase, which takes each
    ''' template question's UID from one of these fields. An empty string marks a question the
    ''' caller removes afterwards. Every public person builder assigns all of these fields before
    ''' building, so values from an earlier call do not carry into the next list.
    ''' </summary>
    Private Shared ID_Nome As String = ""
    Private Shared ID_Morada As String = ""
    Private Shared ID_CodigoPostal As String = ""
    Private Shared ID_Freguesia As String = ""
    Private Shared ID_Concelho As String = ""
    Private Shared ID_Distrito As String = ""
    Private Shared ID_Naturalidade As String = ""
    Private Shared ID_Nacionalidade As String = ""
    Private Shared ID_FormacaoAcademica As String = ""
    Private Shared ID_SituacaoEmprego As String = ""
    Private Shared ID_Profissao As String = ""
    Private Shared ID_EntidadeEmpregadora As String = ""
    Private Shared ID_DataNascimento As String = ""
    Private Shared ID_TipoDocIdent As String = ""
    Private Shared ID_DocIdent As String = ""
    Private Shared ID_ValidadeDocIdent As String = ""
    Private Shared ID_NIF As String = ""
    Private Shared ID_NumSS As String = ""
    Private Shared ID_NumeroUtente As String = ""
    Private Shared ID_Email As String = ""
    Private Shared ID_Telefone As String = ""
    Private Shared ID_Telemovel As String = ""
    Private Shared ID_ResidenciaFreguesia As String = ""
    Private Shared ID_NaturalidadeFreguesia As String = ""
    ''' <summary>
    ''' Section name that GetPerguntasBase writes into the Seccao of every template question. The
    ''' candidate and guardian builders also use it for the questions they insert.
    ''' </summary>
    Private Shared _seccao As String = ""
    ''' <summary>
    ''' Returns the candidate list: the template without the four employment questions, with sex
    ''' inserted after the name and document validity inserted after the document number, numbered 1
    ''' to 18.
    ''' </summary>
    Public Shared Function GetPerguntasCandidato() As List(Of Models.ConfiguracaoPerguntas)

        ID_Nome = PerguntasCandidato.Nome
        ID_Morada = PerguntasCandidato.Morada
        ID_CodigoPostal = PerguntasCandidato.CodigoPostal
        ID_Naturalidade = PerguntasCandidato.Naturalidade
        ID_Nacionalidade = PerguntasCandidato.Nacionalidade
        ID_DataNascimento = PerguntasCandidato.DataNascimento
        ID_TipoDocIdent = PerguntasCandidato.TipoDocIdent
        ID_DocIdent = PerguntasCandidato.DocIdent
        ID_ValidadeDocIdent = PerguntasCandidato.ValidadeDocIdent
        ID_NIF = PerguntasCandidato.NIF
        ID_NumSS = PerguntasCandidato.NumSS
        ID_NumeroUtente = PerguntasCandidato.NumeroUtente
        ID_Email = PerguntasCandidato.Email
        ID_Telefone = PerguntasCandidato.Telefone
        ID_Telemovel = PerguntasCandidato.Telemovel
        ID_ResidenciaFreguesia = PerguntasCandidato.ResidenciaFreguesia
        ID_NaturalidadeFreguesia = PerguntasCandidato.NaturalidadeFreguesia

        ' The candidate has no academic, employment, profession or employer questions. Blanking
        ' these UIDs lets RemoveAll drop those four template questions, so 16 of the 20 remain.
        ID_FormacaoAcademica = ""
        ID_SituacaoEmprego = ""
        ID_Profissao = ""
        ID_EntidadeEmpregadora = ""
        ID_Freguesia = ""
        ID_Concelho = ""
        ID_Distrito = ""
        _seccao = "Candidato"

        ' Must run after all the assignments above, because the template reads the ID_ fields and
        ' _seccao while it constructs each question.
        Dim perguntas = GetPerguntasBase()

        ' Removal happens before the inserts so that index 1, used for the sex question, falls
        ' right after Nome, the template's first question. The sex question gets two fixed
        ' options, is mandatory, and is set active here.
        perguntas.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x.UID))
        'Inserir opção para o sexo
        perguntas.Insert(1, New Models.ConfiguracaoPerguntas With {
                        .UID = PerguntasCandidato.Sexo,
                        .Pergunta = "Sexo",
                        .Seccao = _seccao,
                        .Opcoes = {"Feminino", "Masculino"}.ToList(),
                        .RespostaObrigatoria = True,
                        .Tipo = Candidaturas.Models.TipoReposta.Opcao,
                         .Ativa = True,
                         .Inovar = True
                    })

        ' Places validity right after the document number. After the removal, DocIdent sits at
        ' index 12; the sex insert moves it to 13, so validity goes in at 14. If DocIdent were
        ' missing, FirstOrDefault would give Nothing, IndexOf would return -1, and validity would
        ' land at index 0.
        perguntas.Insert(perguntas.IndexOf(perguntas.FirstOrDefault(Function(x) x.UID = PerguntasCandidato.DocIdent)) + 1, New Models.ConfiguracaoPerguntas With {
        .UID = PerguntasCandidato.ValidadeDocIdent,
        .Pergunta = "Validade do documento de Identificação",
        .Seccao = _seccao,
        .Opcoes = New List(Of String),
        .RespostaObrigatoria = True,
        .Tipo = Candidaturas.Models.TipoReposta.Data,
         .Ativa = True,
         .Inovar = True
   })

        'reordenar as perguntas
        Dim oi = 1
        ' The template's Ordem values now have gaps from the removal and are shifted by the two
        ' inserts. They are rewritten in list order from 1 to 18, which gives Sexo 2 and the
        ' validity question 15.
        For Each p In perguntas
            p.Ordem = oi
            oi += 1
        Next

        Return perguntas
    End Function


    ''' <summary>
    ''' Returns the guardian's questions with the relationship question first. The document validity
    ''' and the freguesias of residence and of birth are cleared, so they are removed.
    ''' </summary>
    Public Shared Function GetPerguntasEE() As List(Of Models.ConfiguracaoPerguntas)

        ' Every guardian UID is copied, including the employment ones. Unlike the candidate list,
        ' the guardian list therefore keeps the formação, profissão, entidade and situação
        ' questions, with the template's Ativa values.
        ID_Nome = PerguntasEE.Nome
        ID_Morada = PerguntasEE.Morada
        ID_CodigoPostal = PerguntasEE.CodigoPostal
        ID_Freguesia = PerguntasEE.Freguesia
        ID_Concelho = PerguntasEE.Concelho
        ID_Distrito = PerguntasEE.Distrito
        ID_Naturalidade = PerguntasEE.Naturalidade
        ID_Nacionalidade = PerguntasEE.Nacionalidade
        ID_FormacaoAcademica = PerguntasEE.FormacaoAcademica
        ID_SituacaoEmprego = PerguntasEE.SituacaoEmprego
        ID_Profissao = PerguntasEE.Profissao
        ID_EntidadeEmpregadora = PerguntasEE.EntidadeEmpregadora
        ID_DataNascimento = PerguntasEE.DataNascimento
        ID_TipoDocIdent = PerguntasEE.TipoDocIdent
        ID_DocIdent = PerguntasEE.DocIdent
        ID_ValidadeDocIdent = ""
        ID_NIF = PerguntasEE.NIF
        ID_NumSS = PerguntasEE.NumSS
        ID_NumeroUtente = PerguntasEE.NumeroUtente
        ID_Email = PerguntasEE.Email
        ID_Telefone = PerguntasEE.Telefone
        ID_Telemovel = PerguntasEE.Telemovel
        ID_ResidenciaFreguesia = ""
        ID_NaturalidadeFreguesia = ""

        ' The section name comes from the guardian constants class rather than a literal, unlike
        ' the other three person builders.
        _seccao = PerguntasEE.NomeSeccao

        ' The template returns 20 questions. Only the two freguesia questions carry blank UIDs
        ' here, so 18 remain after RemoveAll.
        Dim perguntas = GetPerguntasBase()

        'Insert os campos específicos de encarregado de educação separador.
        perguntas.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x.UID))
        ' Parentesco goes to index 0 with an empty option list. The Ordem 0 given here does not
        ' last: the loop below rewrites it to 1 and moves Nome to 2.
        perguntas.Insert(0, New Models.ConfiguracaoPerguntas() With {
       .UID = PerguntasEE.Parentesco,
       .Seccao = _seccao,
       .Pergunta = "Na qualidade de",
       .Opcoes = New List(Of String),
       .RespostaObrigatoria = True,
       .Ordem = 0,
       .Tipo = Candidaturas.Models.TipoReposta.Opcao,
       .Ativa = True,
        .Inovar = True
   })

        'reordenar as perguntas
        Dim i = 1
        ' Needed because the insert at index 0 shifts every question. The final list has 19
        ' questions numbered 1 to 19.
        For Each p In perguntas
            p.Ordem = i
            i += 1
        Next


        Return perguntas
    End Function
    ''' <summary>
    ''' Returns the father list: the template without the two freguesia questions, with every
    ''' question inactive and the template's Ordem values kept.
    ''' </summary>
    Public Shared Function GetPerguntasPai() As List(Of Models.ConfiguracaoPerguntas)

        ID_Nome = PerguntasPai.Nome
        ID_Morada = PerguntasPai.Morada
        ID_CodigoPostal = PerguntasPai.CodigoPostal
        ID_Freguesia = ""
        ID_Concelho = ""
        ID_Distrito = ""
        ID_Naturalidade = PerguntasPai.Naturalidade
        ID_Nacionalidade = PerguntasPai.Nacionalidade
        ID_FormacaoAcademica = PerguntasPai.FormacaoAcademica
        ID_SituacaoEmprego = PerguntasPai.SituacaoEmprego
        ID_Profissao = PerguntasPai.Profissao
        ID_EntidadeEmpregadora = PerguntasPai.EntidadeEmpregadora
        ID_DataNascimento = PerguntasPai.DataNascimento
        ID_TipoDocIdent = PerguntasPai.TipoDocIdent
        ID_DocIdent = PerguntasPai.DocIdent
        ID_ValidadeDocIdent = ""
        ID_NIF = PerguntasPai.NIF
        ID_NumSS = PerguntasPai.NumSS
        ID_NumeroUtente = PerguntasPai.NumeroUtente
        ID_Email = PerguntasPai.Email
        ID_Telefone = PerguntasPai.Telefone
        ID_Telemovel = PerguntasPai.Telemovel
        ' These two blanks remove the residence and birthplace freguesia questions.
        ' ValidadeDocIdent has no question in the template, so blanking it removes nothing.
        ID_ResidenciaFreguesia = ""
        ID_NaturalidadeFreguesia = ""
        _seccao = "Pai"

        Dim perguntas = GetPerguntasBase()

        ' No renumbering follows, so the 18 remaining questions keep the template Ordem 1–4, 6,
        ' 8–20, with gaps at 5 and 7 where the removed freguesia questions were. Their relative
        ' order is unchanged.
        perguntas.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x.UID))

        'Desativo todas as pergutnas por omissão.
        For Each p In perguntas
            ' Overrides the template's Ativa flags, so even questions the template marks active,
            ' such as Nome and NIF, start inactive in this section.
            p.Ativa = False
        Next

        Return perguntas
    End Function

    ''' <summary>
    ''' Follows exactly the same steps as GetPerguntasPai with the mother's UIDs and the section
    ''' "Mãe". The two lists differ only in UIDs and Seccao, and both get Ordem 1–4, 6, 8–20.
    ''' </summary>
    Public Shared Function GetPerguntasMae() As List(Of Models.ConfiguracaoPerguntas)

        ID_Nome = PerguntasMae.Nome
        ID_Morada = PerguntasMae.Morada
        ID_CodigoPostal = PerguntasMae.CodigoPostal
        ID_Freguesia = ""
        ID_Concelho = ""
        ID_Distrito = ""
        ID_Naturalidade = PerguntasMae.Naturalidade
        ID_Nacionalidade = PerguntasMae.Nacionalidade
        ID_FormacaoAcademica = PerguntasMae.FormacaoAcademica
        ID_SituacaoEmprego = PerguntasMae.SituacaoEmprego
        ID_Profissao = PerguntasMae.Profissao
        ID_EntidadeEmpregadora = PerguntasMae.EntidadeEmpregadora
        ID_DataNascimento = PerguntasMae.DataNascimento
        ID_TipoDocIdent = PerguntasMae.TipoDocIdent
        ID_DocIdent = PerguntasMae.DocIdent
        ID_ValidadeDocIdent = ""
        ID_NIF = PerguntasMae.NIF
        ID_NumSS = PerguntasMae.NumSS
        ID_NumeroUtente = PerguntasMae.NumeroUtente
        ID_Email = PerguntasMae.Email
        ID_Telefone = PerguntasMae.Telefone
        ID_Telemovel = PerguntasMae.Telemovel
        ID_ResidenciaFreguesia = ""
        ID_NaturalidadeFreguesia = ""
        _seccao = "Mãe"
        Dim perguntas = GetPerguntasBase()

        perguntas.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x.UID))

        'Desativo todas as pergutnas por omissão.
        For Each p In perguntas
            ' As in the father list, every question starts inactive regardless of the template
            ' flag.
            p.Ativa = False
        Next

        Return perguntas
    End Function

    ''' <summary>
    ''' Shared template of twenty questions in a fixed order. Their UIDs come from the ID_ fields,
    ''' and questions with blank UIDs are still created, leaving their removal to the caller.
    ''' Nacionalidade, TipoDocIdent, NumSS, NumeroUtente, FormacaoAcademica, EntidadeEmpregadora and
    ''' SituacaoEmprego are created inactive, while Profissao is active. Entries without Opcoes keep
    ''' whatever the model gives by default.
    ''' </summary>
    Private Shared Function GetPerguntasBase() As List(Of Models.ConfiguracaoPerguntas)

        ' Two questions share the label "Naturalidade": one is an option list and the other a
        ' district/council/freguesia picker, and they are told apart only by UID. NIF is the only
        ' numeric question and the only one with MaxLength, set to 9.
        Dim perguntas = {
                New Models.ConfiguracaoPerguntas() With {
                    .UID = ID_Nome,
                    .RespostaObrigatoria = True,
                    .Pergunta = "Nome",
                    .Opcoes = New List(Of String),
                    .Tipo = Candidaturas.Models.TipoReposta.Texto,
                    .Ativa = True
                },
                New Models.ConfiguracaoPerguntas() With {
                    .UID = ID_DataNascimento,
                    .RespostaObrigatoria = True,
                    .Pergunta = "Data de nascimento",
                    .Opcoes = New List(Of String),
                    .Tipo = Candidaturas.Models.TipoReposta.Data,
                    .Ativa = True
                },
                New Models.ConfiguracaoPerguntas() With {
                    .UID = ID_Morada,
                    .Pergunta = "Morada",
                    .Opcoes = New List(Of String),
                    .RespostaObrigatoria = True,
                    .Tipo = Candidaturas.Models.TipoReposta.Texto,
                    .Ativa = True
                },
                New Models.ConfiguracaoPerguntas() With {
                    .UID = ID_CodigoPostal,
                    .Pergunta = "Código postal e localidade",
                    .RespostaObrigatoria = True,
                    .Tipo = Candidaturas.Models.TipoReposta.CodigoPostal,
                    .Ativa = True
                },
                New Models.ConfiguracaoPerguntas() With {
                    .UID = ID_ResidenciaFreguesia,
                    .Pergunta = "Residencia",
                    .RespostaObrigatoria = True,
                    .Tipo = Candidaturas.Models.TipoReposta.DistritoConcelhoFreguesia,
                    .Ativa = True
                },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_Naturalidade,
                .Pergunta = "Naturalidade",
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Opcao,
                .Ativa = True
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_NaturalidadeFreguesia,
                .Pergunta = "Naturalidade",
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.DistritoConcelhoFreguesia,
                .Ativa = True
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_Nacionalidade,
                .Pergunta = "Nacionalidade",
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Opcao,
                .Ativa = False
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_Email,
                .Pergunta = "E-mail",
                .Opcoes = New List(Of String),
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Texto,
                .Ativa = True
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_Telemovel,
                .Pergunta = "Telemóvel",
                .Opcoes = New List(Of String),
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Texto,
                .Ativa = True
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_Telefone,
                .Pergunta = "Telefone",
                .Opcoes = New List(Of String),
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Texto,
                .Ativa = True
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_TipoDocIdent,
                .Pergunta = "Tipo de Identificação",
                .Opcoes = New List(Of String),
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Opcao,
                .Ativa = False
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_DocIdent,
                .Pergunta = "Número de Identificação (BI, CC ou passaporte)",
                .Opcoes = New List(Of String),
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Texto,
                .Ativa = True
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_NIF,
                .Pergunta = "Número de Identificação Fiscal",
                .Opcoes = New List(Of String),
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Numerico,
                .Ativa = True,
                .MaxLength = 9
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_NumSS,
                .Pergunta = "NISS",
                .Opcoes = New List(Of String),
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Texto,
                .Ativa = False
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_NumeroUtente,
                .Pergunta = "Nº Sistema de Saúde",
                .Opcoes = New List(Of String),
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Texto,
                .Ativa = False
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_FormacaoAcademica,
                .Pergunta = "Formação académica",
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Opcao,
                .Ativa = False
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_Profissao,
                .Pergunta = "Profissão",
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Opcao,
                .Ativa = True
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_EntidadeEmpregadora,
                .Pergunta = "Entidade empregadora",
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Texto,
                .Ativa = False
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = ID_SituacaoEmprego,
                .Pergunta = "Situação no emprego",
                .RespostaObrigatoria = True,
                .Tipo = Candidaturas.Models.TipoReposta.Opcao,
                .Ativa = False
            }
        }.ToList()

        'reordenar as perguntas
        Dim i = 1
        ' Runs over every template item, blank UIDs included. Ordem follows array order, from Nome
        ' as 1 to SituacaoEmprego as 20. The father and mother lists keep these numbers as they
        ' are, while the candidate and guardian builders renumber.
        For Each p In perguntas
            ' Seccao and Inovar are set here for all items, so the question definitions above
            ' leave them out.
            p.Seccao = _seccao
            p.Inovar = True
            p.Ordem = i
            i += 1
        Next

        Return perguntas
    End Function

    ''' <summary>
    ''' Returns the school data list: three fixed questions that do not depend on the shared fields,
    ''' with Ordem set explicitly from 1 to 3. The school-year question comes first and the
    ''' year-of-study question second, each marked mandatory, active and Inovar.
    ''' </summary>
    Public Shared Function GetPerguntasEscolares() As List(Of Models.ConfiguracaoPerguntas)

        Dim perguntas = {
            New Models.ConfiguracaoPerguntas() With {
                .UID = "72f67bdb-7132-4f76-8553-f387bff7c33a",
                .Seccao = "Dados Escolares",
                .Pergunta = "Ano letivo a que se candidata",
                .RespostaObrigatoria = True,
                .Ordem = 1,
                .Tipo = Candidaturas.Models.TipoReposta.Opcao,
                .Opcoes = New List(Of String),
                .Ativa = True,
                .Inovar = True
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = "e7dee2e8-a1d7-4a5d-9665-6d02e3b41f61",
                .Seccao = "Dados Escolares",
                .Pergunta = "Ano escolar a que se candidata",
                .RespostaObrigatoria = True,
                .Ordem = 2,
                .Tipo = Candidaturas.Models.TipoReposta.Opcao,
                .Ativa = True,
                .Inovar = True
            },
            New Models.ConfiguracaoPerguntas() With {
                .UID = "2ad0afaa-adfe-4328-9c2e-1afcc3baa83b",
                .Seccao = "Dados Escolares",
                .Pergunta = "Língua estrangeira de iniciação",
                .RespostaObrigatoria = True,
                .Ordem = 3,
                .Tipo = Candidaturas.Models.TipoReposta.Opcao,
                .Ativa = True,
                .Inovar = True
            }
        }.ToList()

        Return perguntas
    End Function


End Class
End Namespace
