''' <summary>
''' Roles of a regulado that must also report a capital requirement with their portfolio.
''' </summary>
Friend Enum RolRegulado As Short
    Puesto = RolPUESTOBOLSA
    SAFI = RolSAFI
End Enum
