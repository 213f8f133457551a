' Groups PLC addresses into contiguous byte blocks so that each block can be fetched with one read
' per cycle, and reports changed values to registered callbacks. CMemory owns the list of
' CMemoryPart blocks. AddAdress places each new address in the block that needs the fewest extra
' bytes, or opens a new block, and Update reads the blocks in turn. Each CMemoryPart keeps a byte
' copy of its range and, for each byte, the listeners that cover it. After a read it compares old
' and new bytes and invokes the affected callbacks asynchronously, while GetValue decodes from the
' cached bytes.
Imports System.Xml.Serialization
Imports VerbindungAllgemein

Public Class CMemory

    ''' <summary>
    ''' Upper limit on the growth, in bytes, that an existing block may take on for a new address;
    ''' larger growth opens a new block instead.
    ''' </summary>
    Private Const MAXEMPTY As Integer = 200

    ''' <summary>
    ''' Blocks in insertion order; FindFirstMemoryPart returns the first match, so an address
    ''' covered by several blocks is decoded from the earliest one.
    ''' </summary>
    Private m_memoryList As List(Of CMemoryPart) = New List(Of CMemoryPart)

    Private m_client As SPSClient
    Private m_error As String
    ''' <summary>
    ''' Makes the first Update run Diagnose once before any read.
    ''' </summary>
    Private m_bfirstCall As Boolean = True

    ''' <summary>
    ''' AddAdress, Clear and Update take this lock around m_memoryList.
    ''' </summary>
    Private m_SyncLock As New Object

    Public Sub New(ByVal client As SPSClient)
        m_client = client
    End Sub

    ''' <summary>
    ''' Signature of the change callback: clientHandle is the object passed to AddAdress, and value
    ''' is the freshly decoded value.
    ''' </summary>
    Public Delegate Sub OnDataChangeDelegate(ByVal clientHandle As Object, ByVal value As DataValue)


    ''' <summary>
    ''' Adds a new data point
    ''' </summary>
    Public Sub AddAdress(ByRef adress As CValueSPS, ByVal obj As Object, ByVal callback As OnDataChangeDelegate)
        Dim bestPart As CMemoryPart = Nothing
        ' Holds the smallest growth found so far, with -1 meaning that no block accepts the
        ' address yet.
        Dim erg As Integer = -1
        ' The lock covers the search and creating or growing the part, which changes its byte
        ' and listener lists.
        SyncLock m_SyncLock
            For Each mp As CMemoryPart In m_memoryList
                Dim rg As Integer = mp.CheckNewValue(adress)
                ' A block qualifies when CheckNewValue does not return -1, and ties keep the
                ' earlier block. Example: blocks needing 4 and 0 extra bytes pick the second one,
                ' and the 0 ends the search because nothing can do better.
                If rg <> -1 And (rg < erg Or erg = -1) Then
                    erg = rg
                    bestPart = mp
                End If
                If erg = 0 Then Exit For 'schnellere Abarbeitung möglich
            Next

            ' When no block fits, or the cheapest one would grow by more than MAXEMPTY bytes, the
            ' address gets its own block, sized by the constructor to the address, and the
            ' listener is then registered on it.
            If erg = -1 Or erg > MAXEMPTY Then
                'neues Memory Part erstellen
                Dim pa As New CMemoryPart(adress, m_client)
                pa.AddNewValue(adress, obj, callback)
                m_memoryList.Add(pa)
            Else
                bestPart.AddNewValue(adress, obj, callback)
            End If
        End SyncLock
        ' Logs outside the lock; obj must not be Nothing here because ToString is called on it.
        m_client.SendDebug("Add adress: " + adress.ToString() + " (Objekt:" + obj.ToString() + ")")
    End Sub

    ''' <summary>
    ''' Clears all data 
    ''' </summary>
    Public Sub Clear()
        ' Removes all blocks and with them every registered listener, so AddAdress must be called
        ' again before any value is reported.
        If m_memoryList IsNot Nothing Then
            SyncLock m_SyncLock
                m_memoryList.Clear()
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Updates MemoryParts and reports errors back to client
    ''' </summary>
    Public Function Update() As Integer
        If m_bfirstCall Then
            Diagnose()
            m_bfirstCall = False
        End If

        Dim erg As Integer = 0
        SyncLock m_SyncLock
            ' Blocks are read in list order. The first nonzero code stops the loop, so later
            ' blocks are not read in this cycle, and that code is returned; zero means every block
            ' was read.
            For Each m_MemoryPart As CMemoryPart In m_memoryList
                erg = m_MemoryPart.Update()
                If erg <> 0 Then
                    m_MemoryPart.Diagnose() 'log immer wenn ein fehler auftritt
                    ' The libnodave error code is turned into readable text for the message.
                    m_client.SendError("Error on Update CMemory: " + m_MemoryPart.ToString() + " (" + libnodave.daveStrerror(erg) + ")")
                    Exit For
                End If
            Next
        End SyncLock
        Return erg
    End Function


    ''' <summary>
    ''' Returns value of address if defined and successfully read.
    ''' </summary>
    Public Function GetValue(ByVal adr As CValueSPS) As DataValue
        ' Decodes from the cached bytes of the first block that fully contains adr; no PLC read
        ' happens here, so the value is only as fresh as the last Update.
        Return FindFirstMemoryPart(adr).GetValue(adr)
    End Function

    ''' <summary>
    ''' Returns first Memorypart containing adress else Nothing
    ''' </summary>
    Private Function FindFirstMemoryPart(ByVal adr As CValueSPS) As CMemoryPart
        ' Containment is checked with IsMemoryPartOf, so an address that lies only partly inside a
        ' block does not match it.
        For Each mp As CMemoryPart In m_memoryList
            If mp.IsMemoryPartOf(adr) Then Return mp
        Next
        Return Nothing
    End Function


    Public Function GetLastError() As String
        Return m_error
    End Function

    Public Sub Diagnose()
        ' Runs Diagnose on each block; any exception is caught and dropped so that diagnosis
        ' cannot stop the caller.
        Try
            For Each mp As CMemoryPart In m_memoryList
                mp.Diagnose()
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class

''' <summary>
''' One contiguous byte range of a single area and DB, holding the last bytes read and, for each
''' byte, the listeners to notify.
''' </summary>
Public Class CMemoryPart

    Private m_area As CArea
    Private m_DB As Integer
    Private m_Byte As Integer
    ''' <summary>
    ''' Byte count of the range starting at m_Byte; m_Values and m_Listener are kept at least this
    ''' long, and index 0 stands for byte m_Byte.
    ''' </summary>
    Private m_Lenght As Integer
    Private m_Values As List(Of Byte) = New List(Of Byte)
    ''' <summary>
    ''' When set, the next successful Update reports every listener on every byte, not just changed
    ''' ones; it is set on creation and by each AddNewValue.
    ''' </summary>
    Private m_bForceMessage As Boolean

    ''' <summary>
    ''' One list of Item for each byte in the range; an address spanning several bytes appears in
    ''' the list of each of them.
    ''' </summary>
    Private m_Listener As List(Of List(Of Item)) = New List(Of List(Of Item))

    Private m_client As SPSClient
    Private m_bInit As Boolean
    Private m_error As String


    ''' <summary>
    ''' Creates a new instance with the given values. 
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Public Sub New(ByVal value As CValueSPS, ByVal client As SPSClient)
        SetValue(value)
        m_client = client
        m_bForceMessage = True
    End Sub

    ''' <summary>
    ''' Returns how many bytes the range would have to grow to cover value, or -1 if it cannot take
    ''' it. Example: range 10..13 (m_Byte 10, length 4) and a 2-byte value at 16 give StartDif -6
    ''' and EndDif 18-14 = 4, so the result is 4.
    ''' </summary>
    Public Function CheckNewValue(ByRef value As CValueSPS) As Integer
        If m_area.IsDefined = False Then Return value.GetLenght() 'neue Adresse muss gekauft werden

        If m_area <> value.GetArea Then Return -1 'nicht abrufbar da Area und Abschnitt anderes
        If m_DB <> value.GetDB Then Return -1 'nicht abrufbar da Area-DB anderer Abschnitt

        Dim StartDif As Integer = m_Byte - value.GetByte
        Dim EndDif As Integer = (value.GetByte + value.GetLenght) - (m_Byte + m_Lenght)

        Dim dif As Integer = 0
        If StartDif > 0 Then dif += StartDif
        If EndDif > 0 Then dif += EndDif
        ' For Input and Output areas only growth of 0 or 1 byte is accepted, so such blocks take
        ' only contained or adjacent addresses.
        If (value.GetArea().GetArea = CArea.Area.Input Or value.GetArea.GetArea = CArea.Area.Output) And dif > 1 Then Return -1

        ' The grown range may not exceed 200 bytes in total.
        If dif + m_Lenght > 200 Then Return -1 'zu viel Ungenutzer Speicher darf nicht gelesen werden

        Return dif
    End Function

    ''' <summary>
    ''' Adds new values to the part. Function returns the increase of values neede to be read.
    ''' </summary>
    ''' <returns> Wachstum </returns>
    ''' <remarks></remarks>
    Public Function AddNewValue(ByRef value As CValueSPS, ByVal obj As Object, ByVal callback As CMemory.OnDataChangeDelegate) As Integer
        If m_area.IsDefined = False Then Return SetValue(value) 'neue Adresse muss gekauft werden

        ' Same area and DB checks as CheckNewValue, which the caller uses to choose this block.
        If m_area <> value.GetArea Then Return -1 'nicht abrufbar da Area und Abschnitt anderes
        If m_DB <> value.GetDB Then Return -1 'nicht abrufbar da Area-DB anderer Abschnitt

        Dim StartDif As Integer = m_Byte - value.GetByte()
        Dim EndDif As Integer = (value.GetByte + value.GetLenght) - (m_Byte + m_Lenght)

        Dim dif As Integer = 0
        ' Growing downwards moves the start and prepends entries, so existing indices keep
        ' matching their bytes. Example: range 10..13 plus a 2-byte value at 8 gives StartDif 2,
        ' start 8 and length 6, and two empty entries are inserted at index 0.
        If StartDif > 0 Then
            m_Byte -= StartDif
            m_Lenght += StartDif
            dif += StartDif
            CheckArrayDown()
        End If

        ' Growing upwards only appends entries at the end.
        If EndDif > 0 Then
            m_Lenght += EndDif
            dif += EndDif
            CheckArrayUp()
        End If

        If callback IsNot Nothing Then
            Dim it As New Item(obj, value, callback)
            ' Offset of the value within the grown range; the Item is added to each byte list from
            ' there through the value's last byte.
            StartDif = value.GetByte() - m_Byte

            For po As Integer = StartDif To StartDif + value.GetLenght() - 1 'alle derzugehörigen Listen markieren
                m_Listener.ElementAt(po).Add(it)
            Next
        End If

        m_bForceMessage = True 'sende Daten wenn beim ersten lesen oder sich ein Werte ändert

        Return dif
    End Function

    Private Function SetValue(ByRef value As CValueSPS) As Integer
        m_area = value.GetArea()
        m_DB = value.GetDB()
        m_Byte = value.GetByte()
        m_Lenght = value.GetLenght()
        CheckArrayUp()
        Return m_Lenght
    End Function

    ''' <summary>
    ''' Appends zero bytes and empty listener lists until both lists reach m_Lenght.
    ''' </summary>
    Private Sub CheckArrayUp()
        Do Until m_Values.Count >= m_Lenght
            m_Values.Add(0)
            m_Listener.Add(New List(Of Item))
        Loop
    End Sub

    ''' <summary>
    ''' Inserts at the front, so the added entries stand for the new bytes before the old start.
    ''' </summary>
    Private Sub CheckArrayDown()
        Do Until m_Values.Count >= m_Lenght
            m_Values.Insert(0, 0)
            m_Listener.Insert(0, New List(Of Item))
        Loop
    End Sub

    ''' <summary>
    ''' Reads data and fires events. Returns Integer different from 0 when error
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Update() As Integer
        ' Returns 0 on success, or the code from ReadManyBytes; on a nonzero code the cache, the
        ' listeners and m_bForceMessage stay unchanged.
        Dim erg As Integer = 0

        ' A HashSet, so an Item registered on several changed bytes is notified only once per
        ' cycle.
        Dim updatelist As New HashSet(Of Item)
        Dim HelpArray(10) As Byte
        ' Without a connection the block runs virtually: nothing is read, and each cached byte
        ' counts up by one per cycle, with 255 wrapping to 0.
        Dim bVirtual As Boolean = (m_client.GetConnection Is Nothing)

        If Not bVirtual Then erg = m_client.ReadManyBytes(m_area.GetAreaCode, m_DB, m_Byte, m_Lenght, HelpArray)

        If erg = 0 Then
            For adr As Integer = 0 To m_Lenght - 1
                Dim actByte As Byte
                If bVirtual Then
                    If m_Values.ElementAt(adr) < 255 Then
                        actByte = m_Values.ElementAt(adr) + 1
                    Else
                        actByte = 0
                    End If
                Else
                    actByte = HelpArray(adr)
                End If

                Dim oldByte As Byte = m_Values.ElementAt(adr)
                ' A byte is examined only when it changed or a forced report is pending, and the
                ' cache is updated before its listeners are gathered.
                If actByte <> oldByte Or m_bForceMessage Then
                    m_Values(adr) = actByte
                    Dim ls As List(Of Item) = m_Listener.ElementAt(adr)
                    If ls IsNot Nothing Then
                        For Each it As Item In ls 'mehrere werte in item
                            Dim bit As Integer = it.adr.GetBit()
                            ' Bit listeners fire only when their own bit flipped. Example: bit 3
                            ' gives mask 8; old byte 5 and new byte 13 differ by 8, so the
                            ' listener is notified, while a change from 5 to 4 does not notify it.
                            If bit <> -1 Then
                                Dim MLP As Byte = 1 << bit 'maske lege stelle
                                If ((oldByte Xor actByte) And MLP) <> 0 Or m_bForceMessage Then
                                    updatelist.Add(it)
                                End If
                            Else
                                updatelist.Add(it)
                            End If
                        Next
                    End If
                End If
            Next
            ' Cleared only after a successful read, so a forced report survives a failed cycle.
            m_bForceMessage = False

            'aktion

            For Each it As Item In updatelist
                Dim dv As DataValue = GetValueIntern(it.adr)
                it.callback.BeginInvoke(it.obj, dv, Nothing, Nothing)
            Next
        End If
        Return erg
    End Function

    ''' <summary>
    ''' Returns value of address if defined and successfully read.
    ''' </summary>
    Public Function GetValue(ByVal adr As CValueSPS) As DataValue
        Return GetValueIntern(adr)
    End Function

    Private Function GetValueIntern(ByVal adr As CValueSPS) As DataValue
        Dim dv As New DataValue
        ' Offset of the address within the cached range; multi-byte values take their bytes in
        ' order from there.
        Dim byt As Integer = adr.GetByte - m_Byte
        If adr.GetFormat = DataValueV.Format.Bit Then
            dv.SetBit(m_Values.ElementAt(byt), adr.GetBit)
        ElseIf adr.GetFormat = DataValueV.Format.UnsignedByte Then
            dv.SetByte(m_Values.ElementAt(byt))
        ElseIf (adr.GetFormat = DataValueV.Format.SignedByte Or adr.GetLenght < 2) Then
            dv.SetSByte(m_Values.ElementAt(byt))
        ElseIf adr.GetFormat = DataValueV.Format.SignedShort Then
            dv.SetInt16(m_Values.ElementAt(byt), m_Values.ElementAt(byt + 1))
        ElseIf adr.GetFormat = DataValueV.Format.UnsignedShort Then
            dv.SetUInt16(m_Values.ElementAt(byt), m_Values.ElementAt(byt + 1))
        ElseIf adr.GetFormat = DataValueV.Format.SignedInt Then
            dv.SetInt32(m_Values.ElementAt(byt), m_Values.ElementAt(byt + 1), m_Values.ElementAt(byt + 2), m_Values.ElementAt(byt + 3))
        ElseIf adr.GetFormat = DataValueV.Format.UnsignedInt Then
            dv.SetUInt32(m_Values.ElementAt(byt), m_Values.ElementAt(byt + 1), m_Values.ElementAt(byt + 2), m_Values.ElementAt(byt + 3))
        ElseIf adr.GetFormat = DataValueV.Format.FloatingNumber Then
            dv.SetSingle(m_Values.ElementAt(byt), m_Values.ElementAt(byt + 1), m_Values.ElementAt(byt + 2), m_Values.ElementAt(byt + 3))
        ElseIf adr.GetFormat = DataValueV.Format.String Then
            dv.SetString(m_Values, byt)
        ElseIf adr.GetFormat = DataValueV.Format.Bytes Then
            dv.SetBytes(m_Values, byt, adr.GetLenght())
        ElseIf adr.GetFormat = DataValueV.Format.DateTime Then
            dv.SetDateTime(m_Values, byt)
        End If
        ' A format not listed above leaves dv as newly created.
        Return dv
    End Function

    ''' <summary>
    ''' Checks if the adress is part of this objekt.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsMemoryPartOf(ByVal adresse As CValueSPS) As Boolean
        ' Bereich muss vorhanden sein
        If adresse.GetArea() <> m_area Then Return False
        If adresse.GetDB <> m_DB Then Return False

        ' st holds the first byte of the address and en the byte after its last.
        Dim st As Integer = adresse.GetByte()
        Dim en As Integer = st + adresse.GetLenght()

        ' True only if the address lies fully inside the range. Example: range 10..13; address 12
        ' with length 2 gives en 14 and is inside, while address 13 with length 2 gives en 15 and
        ' is outside.
        If st >= m_Byte And en <= (m_Byte + m_Lenght) Then Return True

        Return False
    End Function

    Public Overrides Function ToString() As String
        ' Only DB areas print their DB number.
        If m_area.GetArea() = CArea.Area.DB Then
            Return m_area.GetName + " DB: " & m_DB & " Start: " & m_Byte & " Lenght: " & m_Lenght
        End If
        Return m_area.GetName + " Start: " & m_Byte & " Lenght: " & m_Lenght
    End Function
    Public Sub Diagnose()
    End Sub
    Public Function GetLastError() As String
        Return m_error
    End Function


    ''' <summary>
    ''' Binds one listener: the object handed back to the callback, the address to decode, and the
    ''' callback itself.
    ''' </summary>
    Private Class Item
        Public obj As Object
        Public adr As CValueSPS
        Public callback As CMemory.OnDataChangeDelegate

        Public Sub New(ByVal obj As Object, ByVal adr As CValueSPS, ByVal callback As CMemory.OnDataChangeDelegate)
            Me.obj = obj
            Me.adr = adr
            Me.callback = callback
        End Sub
    End Class

End Class
