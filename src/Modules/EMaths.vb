Namespace Global.Updater.Modules
    Public Module EMaths
        Public Function getReadableByteValue(bytes As Long) As String
            Dim units As String() = {"b", "Kb", "Mb", "Gb"}
            Dim value As Double = bytes
            Dim unit As Integer = 0

            ' Divides by 1024 while the value is at least 1024 and below Gb; for example, 3198157
            ' becomes 3123.2 Kb, then 3.05 Mb.
            While value >= 1024 AndAlso unit < units.Length - 1
                value /= 1024
                unit += 1
            End While

            ' Rounds to two places; the decimal separator follows the current culture.
            Return Math.Round(value, 2).ToString() & units(unit)
        End Function
    End Module
End Namespace
