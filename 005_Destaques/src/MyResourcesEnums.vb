Imports System.ComponentModel

''' <summary>
''' The icons embedded in this assembly; each Description is its file name
''' (blank placeholders under Resources\).
''' </summary>
Friend Enum MyResourcesIcons
    <Description("save.png")> save
    <Description("saveRed.png")> saveRed
    <Description("previsualizar.png")> previsualizar
    <Description("delete.png")> delete
    <Description("AddImg.png")> AddImg
End Enum

''' <summary>
''' The images embedded in this assembly, named like MyResourcesIcons.
''' </summary>
Friend Enum MyResourcesImages
    <Description("LogoGalmelioSplash.png")> LogoGalmelioSplash
End Enum
