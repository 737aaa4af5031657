''' <summary>
''' Enumerations shared across the program for coordinate systems, separators, object kinds, station
''' formats, map sources, curve types, hemispheres, tree events and the two CyretiaIO roles.
''' OkCancelHelpButtons uses powers of two, so its values can be combined with Or and tested bit by
''' bit. TipoCurva and Evt fix explicit numbers, so any stored or compared numbers depend on those
''' values staying unchanged.
''' </summary>
Public Enum Coordenadas
    UTM
    GEO
End Enum
Public Enum CaractereSeparador
    <SRDescription("Virgula")> Virgula
    <SRDescription("Ponto")> Ponto
End Enum
Public Enum ObjTipo
    TinSurface
    Grading
    Corridor
    CorridorSurface
    PipeNetwork
    Material
    GridSurface
    Layer
    NaoDefinido
    Profile
    Assembly
    PointGroup
    MaterialSection
    SampleLineGroup
    SectionStyle
    SampleLineStyle
    CodeSetStyle
    SampleLineLabelStyle
    SurfaceStyle
    Alignment
    FeatureLine
    StructureLabel
    PartsList
    Part
    [Structure]
    ProfileView
End Enum


Public Enum StationFormat

    StationFormat

    StationIndex

    DecimalStation

    RawStation

End Enum

Public Enum MapOrigin
    GoogleMaps
    Bing
End Enum

Public Enum MapOpts
    Google
    Bing
    Streetview
    GoogleStreet
    BingStreet
End Enum

Public Enum XTM
    UTM
    RTM
    LTM
End Enum
Public Enum OkCancelHelpButtons
    OK = 1
    Cancel = 2
    Help = 4
End Enum

Public Enum CarctereEstaca
    Plus
    Minus
    Auto
    Underline
    None
End Enum

Public Enum TipoCurva
    Reta = 0
    Arco = 1
    Espiral = 2
End Enum

Public Enum Hemisferio
    <SRDescription("Norte")> Norte
    <SRDescription("Sul")> Sul
End Enum

Public Enum CheckState
    Sem
    Sim
    Nao
End Enum

Public Enum Evt
    AfterCheck = 1
    AfterExpand = 2
    AfterCollapse = 3
    BeforeExpand = 4
    BeforeCollapse = 5
    BeforeCheck = 6
End Enum

''' <summary>
''' Client starts the helper process in its constructor, and Server is the helper's side, built by
''' GetNewServer.
''' </summary>
Friend Enum CyretiaIOMode
    Client
    Server
End Enum
