' Stand-in for the maker's InovarMais.Core.Extensions library: the date helpers (module Dates).
Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module Dates

        Private ReadOnly FormatosProprios As String() = {"dd-MM-yyyy", "dd-MM-yyyy HH:mm:ss"}

        ''' <summary>Day-month-year with two-digit day and month, e.g. 04-03-2010.</summary>
        <Extension()> Public Function To_ddmmyyyy_ZeroPadded(data As Date) As String
            Return data.ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Day-month-year and time, e.g. 04-03-2010 14:05:09.</summary>
        Public Function To_ddmmyyyyhhmmss(data As Date) As String
            Return data.ToString("dd-MM-yyyy HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>True when the text reads as a date (current culture, or the day-month-year form written above).</summary>
        Public Function IsDate(texto As String) As Boolean
            If String.IsNullOrWhiteSpace(texto) Then Return False
            Dim d As Date
            Return Date.TryParse(texto, CultureInfo.CurrentCulture, DateTimeStyles.None, d) OrElse
                   Date.TryParseExact(texto.Trim(), FormatosProprios, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
        End Function

        ''' <summary>The first date on or after the given one that falls on the given weekday.</summary>
        <Extension()> Public Function GetNext(data As DateTime, dia As DayOfWeek) As DateTime
            Dim dias = (CInt(dia) - CInt(data.DayOfWeek) + 7) Mod 7
            Return data.AddDays(dias)
        End Function

        ''' <summary>The date alone as SQL date text (yyyy-MM-dd); a UTC value is taken in local time first.</summary>
        <Extension()> Public Function ToSqlDate(data As Date) As String
            If data.Kind = DateTimeKind.Utc Then data = data.ToLocalTime()
            Return data.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function

    End Module

End Namespace
