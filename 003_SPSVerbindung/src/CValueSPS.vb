' Parses a PLC address string into area, DB number, byte, bit and size in bits, and turns these
' back into text. Two syntaxes are accepted. SetValueSPS expects a dot after the DB number, while
' SetValueOPC expects a comma and also handles STRING prefixes and byte counts. Either parser
' returns False at the first rule broken and stores a resource message for GetLastError, and the
' fields may then be partly set. The getters feed CMemoryPart, which groups addresses by area and
' DB and sizes its ranges with GetLenght.
Imports VerbindungAllgemein

Public Class CValueSPS

    Private m_area As CArea
    ''' <summary>
    ''' Set to -1 for areas that are not DBs, so such addresses compare equal on DB number.
    ''' </summary>
    Private m_DB As Integer
    Private m_Byte As Integer
    ''' <summary>
    ''' Bit index from 0 to 7, or -1 when the address names no single bit.
    ''' </summary>
    Private m_Bit As Integer
    ''' <summary>
    ''' Size in bits: 1 for a bit address; otherwise the width from CArea, multiplied by the count
    ''' for byte arrays.
    ''' </summary>
    Private m_Size As Integer
    Private m_Format As DataValueV.Format

    Private m_error As String

    Public Sub New()
        m_area = New CArea
    End Sub

    ''' <summary>
    ''' Setzt Adresse nach Siemens. 
    ''' Bei .NET fehlt "DB" im Buchstaben übersetzung
    ''' </summary>
    Public Function SetValueSPS(ByVal adresse As String, ByVal format As DataValueV.Format) As Boolean
        ' Normalizes case and removes all spaces and a leading percent sign before parsing.
        adresse = adresse.Trim.ToUpper
        adresse = adresse.Replace(" ", "")
        adresse = adresse.TrimStart("%"c)

        If adresse.Length < 3 Then
            m_error = My.Resources.Adresse_zu_kurz_Mindestens_3_Zeichen_noetig
            Return False
        End If

        If m_area.SetArea(adresse) = False Then
            m_error = My.Resources.Erstes_Zeichen_in_der_Adresse_ist_ungueltig
            Return False
        End If

        ' CArea derives the width in bits from the address text, and 0 marks an unknown type.
        m_Size = m_area.GetBitLengthSPS(adresse)

        If m_Size = 0 Then
            m_error = My.Resources.Typ_der_Adresse_ist_ungueltig
            Return False
        End If

        'ermittle DB
        If m_area.IsDB Then
            ' Strips the leading D and B letters and expects the DB number before the first dot.
            ' Example: "DB5.DBW10" becomes "5.DBW10", which gives DB 5 and leaves "DBW10".
            adresse = adresse.TrimStart(" "c, "D"c, "B"c)
            Dim i1 As Integer = adresse.IndexOf("."c)
            If i1 = -1 Then
                m_error = My.Resources.Fehlende_Angabe_von_Punkt_bei_DB
                Return False
            End If
            If i1 + 1 = adresse.Length Then
                m_error = My.Resources.Fehlende_Angabe_von_DB
                Return False
            End If
            If i1 = 0 Then
                m_error = My.Resources.Fehlende_Angabe_eines_DBs_vor_dem_Punkt
                Return False
            End If
            If Integer.TryParse(adresse.Substring(0, i1), m_DB) = False Then
                m_error = My.Resources.Ungueltige_DB_Nummer
                Return False
            End If

            adresse = adresse.Substring(i1 + 1)
        Else
            m_DB = -1
        End If

        'entferne Buchstaben und DB-Nummer
        adresse = adresse.TrimStart("A"c, "O"c, "E"c, "I"c, "M"c, "B"c, "W"c, "L"c, "D"c, "X"c)
        ' The letters before the byte number were trimmed, so "DBW10" is now "10". A dot is then
        ' required for bit addresses and refused for all others.
        Dim i As Integer = adresse.IndexOf("."c)

        If i = -1 And m_Size = 1 Then
            m_error = My.Resources.Fehlende_Angabe_von_Bit_Punkt_fehlt
            Return False
        End If

        If i <> -1 And m_Size <> 1 Then
            m_error = My.Resources.Unerlaubter_Punkt
            Return False
        End If

        ' A dot at the end is rejected here, and so is an empty remainder, since i is then -1 and
        ' the length is 0.
        If i + 1 = adresse.Length Then
            m_error = My.Resources.Fehlende_Angabe_von_Bit_Angabe_nach_Punkt_fehlt
            Return False
        End If

        If i = 0 Then
            m_error = My.Resources.Fehlende_Angabe_eines_Wertes_vor_dem_Punkt
            Return False
        End If

        If i <> -1 Then
            ' The text after the dot is the bit, and the text before it is the byte.
            If Integer.TryParse(adresse.Substring(i + 1), m_Bit) = False Then
                m_error = My.Resources.Ungueltige_Bit_Nummer
                Return False
            End If
            If m_Bit < 0 Or m_Bit > 7 Then
                m_error = My.Resources.Wert_von_Bit_muss_zwischen_0_und_7_sein
                Return False
            End If
            adresse = adresse.Substring(0, i)
        Else
            m_Bit = -1
        End If

        If Integer.TryParse(adresse, m_Byte) = False Then
            m_error = My.Resources.Ungueltige_Byte_Nummer
            Return False
        End If

        ' Word and wider accesses must start on an even byte.
        If m_Size >= 16 And m_Byte Mod 2 <> 0 Then
            m_error = My.Resources.Gerade_Byteadresse_erforderlich
            Return False
        End If
        m_Format = format
        Return True

    End Function

    ''' <summary>
    ''' Setzt Adresse nach OPC 2005
    ''' Bei S5/S7-Connect wird steht "DB" für "M"
    ''' </summary>
    Public Function SetValueOPC(ByVal adresse As String, ByVal format As DataValueV.Format) As Boolean
        ' Unlike SetValueSPS, spaces inside the address and a leading percent sign are kept.
        adresse = adresse.Trim.ToUpper

        If adresse.Length < 3 Then
            m_error = My.Resources.Adresse_zu_kurz_Mindestens_3_Zeichen_noetig
            Return False
        End If

        If m_area.SetArea(adresse) = False Then
            m_error = My.Resources.Erstes_Zeichen_in_der_Adresse_ist_ungueltig
            Return False
        End If

        m_Size = m_area.GetBitLengthOPC(adresse)

        If m_Size = 0 Then
            m_error = My.Resources.Typ_der_Adresse_ist_ungueltig
            Return False
        End If

        'ermittle DB
        If m_area.IsDB Then
            ' Same DB step as SetValueSPS, except that the DB number ends at the first comma.
            adresse = adresse.TrimStart(" "c, "D"c, "B"c)
            Dim i1 As Integer = adresse.IndexOf(","c)
            If i1 = -1 Then
                m_error = My.Resources.Fehlende_Angabe_von_Komma_bei_DB
                Return False
            End If

            If i1 + 1 = adresse.Length Then
                m_error = My.Resources.Fehlende_Angabe_von_DB_Angabe_nach_Komma_fehlt
                Return False
            End If

            If i1 = 0 Then
                m_error = My.Resources.Fehlende_Angabe_eines_DBs_vor_dem_Komma
                Return False
            End If

            If Integer.TryParse(adresse.Substring(0, i1), m_DB) = False Then
                m_error = My.Resources.Ungueltige_DB_Nummer
                Return False
            End If
            adresse = adresse.Substring(i1 + 1)
        Else
            m_DB = -1
        End If

        Dim istString As Boolean = False

        'has STRING?
        Dim i As Integer = adresse.IndexOf("STRING")
        If i = 0 And format = DataValueV.Format.String Then
            adresse = adresse.Substring(i + 6)
            istString = True
        ElseIf i = 0 And format <> DataValueV.Format.String Then
            m_error = My.Resources.Format_nicht_als_String_angegeben
            Return False
        ElseIf i <> 0 And format = DataValueV.Format.String Then
            m_error = My.Resources.Keine_Bezeichnung_STRING_in_Adresse
            Return False
        End If

        'Has Size?
        i = adresse.IndexOf(",")
        ' The count multiplies the element size. Example: size 8 with count 4 gives 32 bits,
        ' so GetLenght is 4. A missing or non-numeric count is an error.
        Dim Size As Integer = 1
        ' The count must follow a comma at index 2 or later; a comma at index 0 or 1 is treated as
        ' no count.
        If i > 1 And format = DataValueV.Format.Bytes Then
            If Integer.TryParse(adresse.Substring(i + 1), Size) = False Then
                m_error = My.Resources.Keine_Bezeichnung_size_in_Adresse
                Return False
            End If
            m_Size = Size * m_Size
            adresse = adresse.Substring(0, i)
        ElseIf i > 1 And format <> DataValueV.Format.Bytes Then
            m_error = My.Resources.Format_nicht_als_Bytes_angegeben
            Return False
        ElseIf i < 2 And format = DataValueV.Format.Bytes Then
            m_error = My.Resources.Keine_Bezeichnung_size_in_Adresse
            Return False
        End If

        'entferne Buchstaben und DB-Nummer
        adresse = adresse.TrimStart("A"c, "O"c, "E"c, "I"c, "M"c, "B"c, "W"c, "L"c, "D"c, "X"c, "T"c)
        ' T is trimmed here as well, unlike in SetValueSPS. A dot is required for bits and strings
        ' and is allowed only for them.
        i = adresse.IndexOf("."c)
        If i = -1 And (m_Size = 1 Or istString) Then
            m_error = My.Resources.Fehlende_Angabe_von_Bit_Punkt_fehlt
            Return False
        End If

        If i <> -1 And m_Size <> 1 And Not istString Then
            m_error = My.Resources.Unerlaubter_Punkt
            Return False
        End If

        If i + 1 = adresse.Length Then
            m_error = My.Resources.Fehlende_Angabe_von_Bit_Angabe_nach_Punkt_fehlt
            Return False
        End If

        If i = 0 Then
            m_error = My.Resources.Fehlende_Angabe_eines_Wertes_vor_dem_Punkt
            Return False
        End If

        If i <> -1 Then
            Dim strBit As String = adresse.Substring(i + 1)

            ' For strings the number after the dot is not parsed and the bit stays -1; only the
            ' byte part before the dot is used.
            If Not istString Then
                If Integer.TryParse(strBit, m_Bit) = False Then
                    m_error = My.Resources.Ungueltige_Bit_Nummer
                    Return False
                End If
                If m_Bit < 0 Or m_Bit > 7 Then
                    m_error = My.Resources.Wert_von_Bit_muss_zwischen_0_und_7_sein
                    Return False
                End If
            Else
                m_Bit = -1
            End If
            adresse = adresse.Substring(0, i)
        Else
            m_Bit = -1
        End If

        If Integer.TryParse(adresse, m_Byte) = False Then
            m_error = My.Resources.Ungueltige_Byte_Nummer
            Return False
        End If

        ' The even-byte rule looks at one element, not at the whole array.
        If m_Size / Size >= 16 And m_Byte Mod 2 <> 0 Then
            m_error = My.Resources.Gerade_Byteadresse_erforderlich
            Return False
        End If

        ' Any one-bit address becomes Bit format, whatever format was passed in.
        If m_Size = 1 Then
            m_Format = DataValueV.Format.Bit
        Else
            m_Format = format
        End If
        Return True

    End Function

    ''' <summary>
    ''' Gibt Siemens Adresse als String zurück
    ''' </summary>
    Public Function GetAdressSPS() As String
        ' Rebuilds the dotted form: the area, then for DBs the number and ".DB", then X with
        ' byte.bit for bits, or B, W or D and the byte for 8, 16 or 32 bits.
        Dim adresse As String = m_area.GetAreaShortName
        If m_area.IsDB Then adresse += m_DB & ".DB"
        If m_Size = 1 Then
            If m_area.IsDB Then adresse += "X"
            adresse += m_Byte & "." & m_Bit
        Else
            If m_Size = 8 Then adresse += "B"
            If m_Size = 16 Then adresse += "W"
            If m_Size = 32 Then adresse += "D"
            adresse &= m_Byte
        End If
        Return adresse
    End Function

    ''' <summary>
    ''' Gibt OPC Adresse als String zurück
    ''' </summary>
    Public Function GetAdressOPC() As String
        ' Rebuilds the comma form; strings and byte arrays write their size in bytes after the
        ' byte number, and 64 bits use DT.
        Dim adresse As String = m_area.GetAreaShortName
        If m_area.IsDB Then adresse += m_DB & ","
        If m_Format = DataValueV.Format.String Then
            adresse += "STRING" & m_Byte & "." & m_Size / 8
        ElseIf m_Format = DataValueV.Format.Bytes Then
            adresse += "B" & m_Byte & "," & m_Size / 8
        ElseIf m_Size = 1 Then
            If m_area.IsDB Then adresse += "X"
            adresse += m_Byte & "." & m_Bit
        Else
            If m_Size = 8 Then adresse += "B"
            If m_Size = 16 Then adresse += "W"
            If m_Size = 32 Then adresse += "D"
            If m_Size = 64 Then adresse += "DT"
            adresse &= m_Byte
        End If
        Return adresse
    End Function
    ''' <summary>
    ''' Names the whole byte that holds the address, as B plus the byte number, dropping any bit.
    ''' </summary>
    Public Function GetAdressOPCByteFromBit() As String
        Dim adresse As String = m_area.GetAreaShortName
        If m_area.IsDB Then adresse += m_DB & ","
        adresse += "B" & m_Byte
        Return adresse
    End Function

    Public Function GetLenght() As Integer
        ' Converts bits to bytes; a bit address gives 0 here and is reported as 1 byte. Example:
        ' 32 bits give 4.
        Dim bytelength As Integer = m_Size / 8
        If bytelength < 1 Then Return 1
        Return bytelength
    End Function

    Public Function GetArea() As CArea
        Return m_area
    End Function

    Public Function GetDB() As Integer
        Return m_DB
    End Function

    Public Function GetByte() As Integer
        Return m_Byte
    End Function

    Public Function GetBit() As Integer
        ' Returns -1 for anything wider than one bit, whatever m_Bit holds.
        If m_Size <> 1 Then Return -1
        Return m_Bit
    End Function

    Public Function GetFormat() As DataValueV.Format
        Return m_Format
    End Function

    Public Function GetLastError() As String
        Return m_error
    End Function

    Public Overrides Function ToString() As String
        ' The OPC form is the text that appears in CMemory's debug messages.
        Return GetAdressOPC()
    End Function

End Class
