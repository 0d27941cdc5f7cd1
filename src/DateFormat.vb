Option Strict Off
Option Explicit On

Imports PCDLRN
Imports System.Globalization

Module DateFormat

    Dim forceDotCulture As CultureInfo

    ''' <summary>
    ''' A clone is writable while the current culture can be read-only. The comma group separator
    ''' keeps it distinct from the dot.
    ''' </summary>
    Sub ChangeRegionalSettings()
        ' Clone current culture.
        forceDotCulture = DirectCast(System.Windows.Forms.Application.CurrentCulture.Clone(), CultureInfo)

        ' Modify number format (decimal separator).
        forceDotCulture.NumberFormat.NumberDecimalSeparator = "."
        forceDotCulture.NumberFormat.NumberGroupSeparator = ","

        ' Register culture as being default.
        System.Windows.Forms.Application.CurrentCulture = forceDotCulture
    End Sub

End Module
