' Enumeration of fixed numeric scan mode codes, marked as type-equivalent to the PCDLRN interop
' enum with that GUID and name.
Imports LaserConverter
Namespace Global.PCDLRN
    <System.Runtime.InteropServices.TypeIdentifierAttribute("17D40C93-5349-4DEF-B20D-ADEEE5300E42", "PCDLRN.BSCANNMODE_ENUM")>
    Public Enum BSCANNMODE_ENUM
        BSCANNMODE_FINDCADNOMINAL = 400001
        BSCANNMODE_MASTERDATA = 400002
        BSCANNMODE_FINDCADNOMSMULTIROW = 400003
    End Enum
End Namespace
