' Enumeration of fixed numeric scan operation mode codes. The TypeIdentifier attribute makes it
' type-equivalent to the embedded PCDLRN interop enum with that GUID and name.
Imports LaserConverter
Namespace Global.PCDLRN
    <System.Runtime.InteropServices.TypeIdentifierAttribute("17D40C93-5349-4DEF-B20D-ADEEE5300E42", "PCDLRN.BSCANOPMODE_ENUM")>
    Public Enum BSCANOPMODE_ENUM
        BSCANOPMODE_REGULARLEARN = 500011
        BSCANOPMODE_DEFINEPATHFROMHITS = 500021
        BSCANOPMODE_HIGHSPEEDFEATUREBASED = 500022     '| ePcdOnly
        BSCANOPMODE_NORMALEXECUTION = 500201     '| ePcdOnly
    End Enum
End Namespace
