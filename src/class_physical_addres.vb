Option Explicit On
Option Strict On

Imports System.Net.NetworkInformation

Public Class class_physical_addres
    Implements IDisposable

    Private ThisPropertyValue As Integer
    Private disposed As Boolean = False

    ''' <summary>
    ''' SomeValue only seeds ThisProperty; getAddress does not use it.
    ''' </summary>
    Public Sub New(ByVal SomeValue As Integer)

        disposed = False
        ThisPropertyValue = SomeValue

    End Sub

    ''' <summary>
    ''' Returns the address of the first interface that is neither loopback nor tunnel, as hex
    ''' digits without separators (e.g. "001A2B3C4D5E"), or "" when none is found.
    ''' </summary>
    Public Function getAddress() As String

        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces
            With nic
                ' Interfaces are taken in the order GetAllNetworkInterfaces lists them, and their
                ' state is not checked, so an adapter that is down can be the one returned.
                If .NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso .NetworkInterfaceType <> NetworkInterfaceType.Tunnel Then
                    Return .GetPhysicalAddress.ToString
                End If
            End With
        Next
        Return ""

    End Function

    Public Property ThisProperty() As Integer
        Get
            ' Make sure the object hasn't been disposed yet.
            CheckIfDisposed()
            Return ThisPropertyValue
        End Get
        Set(ByVal Value As Integer)
            ' Make sure the object hasn't been disposed yet.
            CheckIfDisposed()
            ThisPropertyValue = Value
        End Set
    End Property

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' This method checks to see if the object has been disposed.
    ' If Yes, then throw an ObjectDisposedException. 
    Sub CheckIfDisposed()

        ' After Dispose, ThisProperty throws instead of returning its value.
        If Me.disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString, _
                "This object has been disposed.")
        End If
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        Static reentrant As Boolean = False
        If Not disposed Then
            If disposing Then
                ' Since Dispose was call and not garbage collection for this
                ' object, it is valid to free both managed and unmanaged resources.

            End If
            MyBase.Finalize()
        End If
        disposed = True
    End Sub
End Class
