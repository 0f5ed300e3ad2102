' Description attributes from System.ComponentModel give each option value a German label; these
' enums choose identical-part numbering scope and matching features.
Imports System.ComponentModel

Namespace Options


  Public Enum IdenticalPartNumberTypeEnum

    <Description("Projektspezifisch")>
    ProjectSpecific

    <Description("Projektübergreifend")>
    CrossProject
  End Enum

  Public Enum IdenticalPartNumberFeaturesEnum
    <Description("Geometrie")>
    Geometry

    <Description("Geometrie und Material")>
    GeometryAndMaterial
  End Enum
End Namespace
