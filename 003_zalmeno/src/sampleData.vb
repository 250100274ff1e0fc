Imports System.Runtime.InteropServices

''' <summary>
''' Datastream mit Beschleunigungswerten. Das sind i1 bis i4410.
''' 
''' Die Werte werden nun so auf die Platte geschreiben, das zuerst das LOW-Byte, dann
''' das HIGH-Byte kommt. (Die Timer-Flanke wird ignoriert, da
''' klar ist, das die erste Messung zum Zeitpunkt t=0 steht.)
'''
''' Es ist auch eine Harware-Prüfsumme ReG vorhanden. Einfach die Registerbits 32 - 47
''' speichern. LOW-Byte zuerst, HIGH-Byte danach.
''' </summary>
''' <remarks></remarks>
Partial Public Class sampleData
    Private vals As samplevalue()

    Public Sub New(ByVal ba As Byte())
        ReDim vals(4409)
        fromByteArray(ba)
    End Sub

    Default Public Property values(ByVal index As Integer) As samplevalue
        Get
            If vals IsNot Nothing AndAlso (index >= 0 And index < vals.Length) Then
                Return vals(index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As samplevalue)
            If vals Is Nothing Then
                ReDim vals(4409)
            End If
            If index >= 0 And index < vals.Length Then
                vals(index) = value
            End If
        End Set
    End Property

    Public Sub fromByteArray(ByVal ba As Byte())
        For n As Integer = 0 To vals.Length - 1
            vals(n) = New samplevalue(ba(n * 2), ba(n * 2 + 1))
        Next n
    End Sub

    Public Function toByteArray() As Byte()
        Dim ba As Byte() = New Byte() {}
        Dim bn As Integer

        If Not vals Is Nothing Then
            ReDim ba(vals.Length * 2 - 1)
            For bn = 0 To (vals.Length - 1) * 2 Step 2
                ba(bn) = Me.values(CInt(bn / 2)).byteval1
                ba(bn + 1) = Me.values(CInt(bn / 2)).byteval2
            Next bn

        End If
        Return ba
    End Function
End Class

<StructLayout(LayoutKind.Explicit)> _
Public Structure samplevalue
    <FieldOffset(0)> _
    Public intval As Int32
    <FieldOffset(0)> _
    Public byteval1 As Byte
    <FieldOffset(1)> _
    Public byteval2 As Byte

    Public Sub New(ByVal byte1 As Byte, ByVal byte2 As Byte)
        Me.New()
        byteval1 = byte1
        byteval2 = byte2
    End Sub

    Public Sub New(ByVal int As Int32)
        Me.New()
        intval = int
    End Sub
End Structure
