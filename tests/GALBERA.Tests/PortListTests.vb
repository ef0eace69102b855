Imports Microsoft.Win32

''' <summary>
''' List button: the ports registered under Drivers\Active.
''' </summary>
Public Class PortListTests

    ''' <summary>
    ''' Writes an entry under Drivers\Active\&lt;driver&gt; whose Name and Key values point at a
    ''' second key, then creates that second key. FriendlyName is set only when one is given, so
    ''' passing Nothing leaves the target key without that value.
    ''' </summary>
    Private Shared Sub RegisterPort(ByVal i_sDriver As String, ByVal i_sName As String, ByVal i_sKey As String, ByVal i_sFriendly As String)
        Using loKey As RegistryKey = Registry.LocalMachine.CreateSubKey("Drivers\Active\" & i_sDriver)
            loKey.SetValue("Name", i_sName)
            loKey.SetValue("Key", i_sKey)
        End Using
        Using loKey As RegistryKey = Registry.LocalMachine.CreateSubKey(i_sKey)
            If i_sFriendly IsNot Nothing Then loKey.SetValue("FriendlyName", i_sFriendly)
        End Using
    End Sub

    ''' <summary>
    ''' Deletes every key the tests create. Passing False makes a missing key not throw, so the same
    ''' call can clear leftovers before the test and clean up after it. Deleting Drivers\GalTest
    ''' also removes its Serial4, Serial8 and Keyboard subkeys.
    ''' </summary>
    Private Shared Sub RemovePorts()
        For Each lsKey As String In {"Drivers\Active\GalTest1", "Drivers\Active\GalTest2", "Drivers\Active\GalTest3", "Drivers\Active\GalTest4", "Drivers\GalTest", "Drivers\BuiltIn\IrCOMM"}
            Registry.LocalMachine.DeleteSubKeyTree(lsKey, False)
        Next
    End Sub

    <Fact>
    Public Sub ListSelectsPortRefreshesAndCancels()
        RemovePorts()
        RegisterPort("GalTest1", "COM6:", "Drivers\BuiltIn\IrCOMM", Nothing)
        RegisterPort("GalTest2", "COM4:", "Drivers\GalTest\Serial4", "Test Serial A")
        ' A KBD1: entry with no target key; the list asserted below leaves it out.
        Using loKey As RegistryKey = Registry.LocalMachine.CreateSubKey("Drivers\Active\GalTest3")
            loKey.SetValue("Name", "KBD1:")
            loKey.SetValue("Key", "Drivers\GalTest\Keyboard")
        End Using
        WriteSettings()
        Try
            Using loApp As New AppHost()
                ' Post is used wherever a click opens a modal window or message box; UI is used
                ' for the other clicks.
                loApp.Post(Sub() loApp.Form.cmdList.PerformClick())
                Dim loList As fSerialList = loApp.Dialog(Of fSerialList)()
                ' The expected list puts COM4 before COM6 although COM6 was registered first. The
                ' entry with no FriendlyName is expected to show as "IR Device".
                Assert.Equal({"COM4 - Test Serial A", "COM6 - IR Device"}, loApp.UI(Function() loList.lstPorts.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()))

                ' No row is selected yet, so Select must warn and leave the dialog open.
                loApp.Post(Sub() loList.cmdSelect.PerformClick())
                Assert.Equal("Please select a valid port.", loApp.MessageBoxText())
                Assert.True(loApp.UI(Function() loList.Visible))

                RegisterPort("GalTest4", "COM8:", "Drivers\GalTest\Serial8", "Test Serial B")
                loApp.UI(Sub() loList.cmdRefresh.PerformClick())
                Assert.Equal(3, loApp.UI(Function() loList.lstPorts.Items.Count))

                ' After the refresh the rows are COM4, COM6 and COM8, so index 1 is COM6.
                loApp.UI(Sub() loList.lstPorts.SelectedIndex = 1)
                loApp.UI(Sub() loList.cmdSelect.PerformClick())
                ' WaitFor polls because the value is applied only as the dialog closes.
                Assert.True(WaitFor(Function() loApp.UI(Function() loApp.Form.nudComPort.Value) = 6))
                loApp.WaitClosed()

                loApp.Post(Sub() loApp.Form.cmdList.PerformClick())
                loList = loApp.Dialog(Of fSerialList)()
                ' Index 2 is COM8. Cancel must leave the port at 6, not 8.
                loApp.UI(Sub() loList.lstPorts.SelectedIndex = 2)
                loApp.UI(Sub() loList.cmdCancel.PerformClick())
                loApp.WaitClosed()
                Assert.Equal(6, loApp.UI(Function() loApp.Form.nudComPort.Value))
            End Using
        Finally
            ' Runs even when an assertion fails, so registry entries do not leak into later runs.
            RemovePorts()
        End Try
    End Sub

End Class
