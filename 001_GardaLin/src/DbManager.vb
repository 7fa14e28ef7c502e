''' <summary>
''' The programs of the family; the running one is chosen at the start.
''' </summary>
Public Class DbManager
    Public Enum enProgram
        Kadry
        KadryPodatnik
        KadryMikro
        KadryPlus
        KPiR
        KPiRPlus
        Magazyn
        MagazynPlus
        Fakturowanie
        FakturowaniePlus
    End Enum
End Class
