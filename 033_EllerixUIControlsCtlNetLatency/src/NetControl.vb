' Pings one host on a background worker and shows the round-trip times in a collapsible header
' panel with a chart, an events list and optional over-limit alerts. DoLatencyTests sends one ping
' per interval and records successful times and a running average in a shared sample window under
' a lock. It passes every reply to ProgressChanged, which updates labels, chart and events on the
' UI thread. startICMP starts the loop only if Load resolved the host, and stopICMP or the parent
' form closing cancels it.
Imports System.Net.NetworkInformation
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices
Public Class NetControl

	''' <summary>
	''' Two parallel lists kept in step: Values holds round-trip times and Index holds the matching
	''' time-of-day labels used as chart X values. The worker writes them and the UI thread reads
	''' them, so every access is made under SyncLock on the instance.
	''' </summary>
	Private Class DataPoints
		Public Values As New List(Of Long)
		Public Index As New List(Of String)

		Public Sub Add(Key As String, Value As Long)
			Values.Add(Value)
			Index.Add(Key)
		End Sub

		''' <summary>
		''' Drops the entry at position 0, which is the oldest sample because Add appends.
		''' </summary>
		Public Sub RemoveLast()
			Values.RemoveAt(0)
			Index.RemoveAt(0)
		End Sub
	End Class

	Public Event CollapsedChanged()
	''' <summary>
	''' Sample window shared by the worker and the UI thread; it is also the lock object.
	''' </summary>
	Dim _DataPoints As New DataPoints

	<DllImport("user32.dll")>
	Private Shared Function MessageBeep(ByVal uType As IntPtr) _
   As Boolean
	End Function

	Public Property TotalPointsTotrack As Integer = 300

	Public Property TotalPointsToTrackForAverage = 60

	''' <summary>
	''' The numeric values are passed unchanged to MessageBeep as its uType.
	''' </summary>
	Public Enum MessageBeepType As Integer
		OK = 0
		[Error] = 16
		Warning = 48
		Information = 64
	End Enum


	Public Property Hostname() As String
		Get
			Return _hostname
		End Get
		Set(ByVal Value As String)
			_hostname = Value
		End Set
	End Property

	''' <summary>
	''' When set, pings and the shown address use this address and the host name is not resolved.
	''' </summary>
	Public Property UseThisIP As Net.IPAddress = Nothing

	Public Property DefaultBeepSound As MessageBeepType = MessageBeepType.Error


	Dim _hostname As String = "Localhost"
	Dim _HostIsBogus As Boolean = False

	''' <summary>
	''' Runs on the worker thread, so the label update is marshalled to the UI thread with
	''' BeginInvoke. Resolution uses the first address returned.
	''' </summary>
	Private Sub MainWorker_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles MainWorker.DoWork
		Try
			If _UseThisIP IsNot Nothing Then
				Dim ipText As String = _UseThisIP.ToString
				BeginInvoke(New MethodInvoker(Sub() lblhostname.Values.ExtraText = ipText))
			Else
				' If resolution throws here, the shown address is kept and the pings below still run.
				Dim ipText As String = System.Net.Dns.GetHostEntry(_hostname).AddressList(0).ToString
				BeginInvoke(New MethodInvoker(Sub() lblhostname.Values.ExtraText = ipText))
			End If
		Catch ex As Exception
		End Try

		' sender is the BackgroundWorker, and this call returns only once cancellation is
		' requested.
		DoLatencyTests(sender)

	End Sub

	''' <summary>
	''' Highest round-trip time seen since the control was created; it only ever rises.
	''' </summary>
	Dim _High As Integer = 0
	''' <summary>
	''' Written by the worker and read by the UI thread.
	''' </summary>
	Dim avg As UInt64 = 0
	''' <summary>
	''' Stays False until the window first holds enough samples, then never goes back.
	''' </summary>
	Dim _showAvg As Boolean = False
	Dim _parentForm As Form = Nothing
	Dim _parentIsClosing As Boolean = False

	Public ReadOnly Property AverageLatency As ULong
		Get
			Return avg
		End Get
	End Property

	Public ReadOnly Property High As Integer
		Get
			Return _High
		End Get
	End Property

	''' <summary>
	''' Each pass pings once, updates the window, reports the reply and sleeps, so the real period
	''' is the ping time plus the interval. An exception skips the count and report for that pass,
	''' but the loop goes on.
	''' </summary>
	Private Sub DoLatencyTests(worker As BackgroundWorker)
		While worker.CancellationPending = False
			Try
				Using pinger = New Ping()

					Dim reply As PingReply
					If _UseThisIP IsNot Nothing Then
						' This overload uses Ping's default timeout; the host-name branch waits at
						' most 2000 ms.
						reply = pinger.Send(_UseThisIP)
					Else
						reply = pinger.Send(_hostname, 2000)
					End If

					SyncLock _DataPoints
						' This trims before adding, so with the default 300 the window never exceeds 300.
						' Only a successful ping adds a sample, so a failed ping on a full window leaves 299.
						If _DataPoints.Index.Count >= _TotalPointsTotrack Then
							_DataPoints.RemoveLast()
						End If

						If reply.Status = IPStatus.Success Then _DataPoints.Add(Date.Now.ToLocalTime.ToLongTimeString, reply.RoundtripTime)
						If _DataPoints.Values.Count >= _TotalPointsToTrackForAverage Then
							' Skip passes over the older samples, so once more than 60 are held
							' this averages the newest 60 in the window. Assigning the Double result
							' to a UInt64 rounds it, so 40.6 becomes 41.
							avg = _DataPoints.Values.Skip(_DataPoints.Values.Count - _TotalPointsToTrackForAverage).Average
							_showAvg = True
						End If
					End SyncLock

					' Counts every completed ping, successful or not.
					_TotalPingTests += 1

					' Failed replies are reported too, so the status label shows timeouts.
					worker.ReportProgress(0, reply)
				End Using
			Catch ex As Exception

			End Try
			Threading.Thread.Sleep(_TestIntervalInmilliseconds)
		End While
	End Sub


	Private Sub MainWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles MainWorker.ProgressChanged
		Try
			SuspendLayout()
			Chart1.SuspendLayout()

			'To eliminate an annoying little possibility that we're trying to update a label control that no longer exists.
			If MainWorker.CancellationPending Then Exit Sub
			' These exits still run the Finally block but skip DoNotify at the end.
			If _parentIsClosing Then Exit Sub

			'Jamming in limited items to display here (because I can) and I don't want to clutter the UI' wise. elsewise the listbox would be unreadable with my interval setting. change the number to display higher if needed and Remove from the Collection class.
			If LvLatencyEvents.Items.Count > _TotalPointsTotrack Then LvLatencyEvents.Items.RemoveAt(0)


			LblICMPAttempts.Values.ExtraText = _TotalPingTests
			LblICMPLatency.Values.ExtraText = e.UserState.RoundtripTime.ToString + "ms"

			Dim newHigh = False
			Dim dt = Date.Now.ToLocalTime
			' A new maximum is logged as a high, and the spike check below skips it so it is not
			' listed twice.
			If e.UserState.RoundtripTime > _High Then
				_High = e.UserState.RoundtripTime
				Dim LvItem As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(dt.ToLongDateString + " - " + dt.ToLongTimeString)
				LvItem.SubItems.Add(_High.ToString + " ms")
				LvLatencyEvents.Items.Add(LvItem)
				newHigh = True
			End If

			NetLatency.ValuesPrimary.Description = "Last: " + e.UserState.RoundtripTime.ToString + "ms" +
			" Highest: " + _High.ToString + "ms"

			lbllastNetMessage.Values.ExtraText = System.Enum.GetName(GetType(System.Net.NetworkInformation.IPStatus), e.UserState.Status)

			' The chart is rebuilt from the whole window, and the lock keeps the worker from
			' changing the lists during binding.
			Chart1.Series("Series1").Points.Clear()
			SyncLock _DataPoints
				Chart1.Series("Series1").Points.DataBindXY(_DataPoints.Index, _DataPoints.Values)
			End SyncLock

			If _showAvg = True Then
				NetLatency.ValuesSecondary.Description = avg.ToString("N") + " ms"
				NetLatency.ValuesSecondary.Heading = "Latency Average"
				NetLatency.HeaderVisibleSecondary = True


				'I don't care much about averages, generally care about unanticipated large changes in latency. However if it's already the 'new high' it doesn't need duplicated in the events list.

				If newHigh = False Then
					If e.UserState.RoundtripTime <> 0 Then
						' Logs a time that is more than 25% above the average: with avg 40 the
						' limit is 50, so 51 ms is logged and 50 ms is not.
						If e.UserState.RoundtripTime > (avg * 0.25) + avg Then

							Dim LvItem As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(dt.ToLongDateString + " - " + dt.ToLongTimeString)
							LvItem.SubItems.Add(e.UserState.RoundtripTime & " ms")
							LvLatencyEvents.Items.Add(LvItem)
						End If
					End If

				End If

			Else
				NetLatency.HeaderVisibleSecondary = False
			End If
		Catch ex As Exception
			'Let's not cause a crash because we haven't updated data for a moment or something.
		Finally
			ResumeLayout()
			Chart1.ResumeLayout()
		End Try

		If e.UserState.Status = IPStatus.Success Then DoNotify(e.UserState.RoundtripTime)
	End Sub

	''' <summary>
	''' Returns iValue divided by iDivide as a Double, or 0 if the division throws.
	''' </summary>
	Private Function Average(iValue As ULong, iDivide As ULong) As Double
		Dim dd As Double
		Try
			dd = iValue / iDivide
		Catch ex As Exception
			dd = 0
		End Try

		Return dd

	End Function


	''' <summary>
	''' If the host cannot be resolved, the error is shown in the header and status label, and the
	''' host is marked so startICMP will not start.
	''' </summary>
	Private Sub NetControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		NetLatency.Collapsed = True
		NetLatency.HeaderVisibleSecondary = False

		Try
			lblhostname.Text = My.Computer.Name.ToLower + " to " + _hostname
			If _UseThisIP IsNot Nothing Then
				lblhostname.Values.ExtraText = _UseThisIP.ToString
			Else
				lblhostname.Values.ExtraText = System.Net.Dns.GetHostEntry(_hostname).AddressList(0).ToString()
			End If


			NetLatency.ValuesPrimary.Heading = _hostname

		Catch ex As Exception
			lblhostname.Text = My.Computer.Name.ToLower + " to " + _hostname
			lblhostname.Values.ExtraText = "(Unknown)"
			NetLatency.ValuesPrimary.Heading = _hostname
			NetLatency.ValuesPrimary.Description = ex.Message
			lbllastNetMessage.Values.ExtraText = ex.Message
			_HostIsBogus = True
		End Try

		' FindForm is Nothing when the control has no form, and then no closing handler is
		' attached.
		_parentForm = FindForm()
		If _parentForm IsNot Nothing Then AddHandler _parentForm.FormClosing, AddressOf Handler_ParentFormClosing
	End Sub

	Private Sub Handler_ParentFormClosing(sender As Object, e As System.ComponentModel.CancelEventArgs)
		_parentIsClosing = True
		MainWorker.CancelAsync()
	End Sub

	Public Sub startICMP()
		If MainWorker.IsBusy = True Then Exit Sub
		If _HostIsBogus = True Then Exit Sub
		MainWorker.RunWorkerAsync()
	End Sub

	''' <summary>
	''' Only requests cancellation; the loop sees it after the current ping and sleep.
	''' </summary>
	Public Sub stopICMP()
		MainWorker.CancelAsync()
	End Sub

	''' <summary>
	''' Shows whichever of the expand and collapse buttons fits the new state, sets the matching
	''' height, then notifies listeners.
	''' </summary>
	Private Sub NetLatency_CollapsedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetLatency.CollapsedChanged

		If NetLatency.Collapsed = True Then
			ButExpand.Visible = True
			ButCollapse.Visible = False
			Me.Height = 25
		Else
			ButExpand.Visible = False
			ButCollapse.Visible = True
			Me.Height = 306
		End If
		RaiseEvent CollapsedChanged()
	End Sub

	Dim _TestIntervalInmilliseconds As Integer = 1000
	Public Property TestIntervalInmilliseconds As Integer
		Get
			Return _TestIntervalInmilliseconds
		End Get
		Set(value As Integer)
			_TestIntervalInmilliseconds = value
		End Set
	End Property
	''' <summary>
	''' Declared without a type, so it holds an Object, which is incremented on the worker thread.
	''' </summary>
	Dim _TotalPingTests = 0
	Public ReadOnly Property TotalPingTests()
		Get
			Return _TotalPingTests
		End Get
	End Property
	''' <summary>
	''' Alert threshold in ms; alerts and sound stay off until enabled in the notify dialog.
	''' </summary>
	Dim _NotifyMaxMS As Integer = 30
	Dim _NotifyEnabled As Boolean = False
	Dim _NotifySoundEnabled As Boolean = False

	''' <summary>
	''' Changes made in the dialog are kept only when it returns OK.
	''' </summary>
	Private Sub ButtonSpecHeaderGroup1_Click(sender As Object, e As EventArgs) Handles ButtonSpecHeaderGroup1.Click
		Using d = New frmNotify
			d.NotifyMax = _NotifyMaxMS
			d.NotifyEnabled = _NotifyEnabled
			d.PlaySound = _NotifySoundEnabled
			d.Hostname = _hostname

			Dim result = d.ShowDialog(Me)
			If result <> DialogResult.OK Then Exit Sub
			_NotifyEnabled = d.NotifyEnabled
			_NotifyMaxMS = d.NotifyMax
			_NotifySoundEnabled = d.PlaySound
		End Using
	End Sub

	Dim OriginalParent As Control = Nothing
	Dim ExpandedForm As FrmPopOut = Nothing

	Public Sub CloseFromPopOut()
		DoCollapse()
	End Sub

	''' <summary>
	''' Toggling the panel also resizes the control through NetLatency_CollapsedChanged before the
	''' control moves into the pop-out window.
	''' </summary>
	Private Sub ButExpand_Click(sender As Object, e As EventArgs) Handles ButExpand.Click
		OriginalParent = Me.Parent
		ExpandedForm = New FrmPopOut
		ExpandedForm.Text = Hostname
		ExpandedForm.NetCtl = Me
		If NetLatency.Collapsed = True Then
			NetLatency.Collapsed = False
		Else
			NetLatency.Collapsed = True
		End If
		Me.Parent = ExpandedForm
		Me.Dock = DockStyle.Fill
		ExpandedForm.Show()
	End Sub

	Private Sub ButCollapse_Click(sender As Object, e As EventArgs) Handles ButCollapse.Click
		DoCollapse()
	End Sub

	''' <summary>
	''' When a pop-out exists, the control goes back to its remembered parent, docked at the bottom,
	''' and the pop-out is closed and disposed.
	''' </summary>
	Public Sub DoCollapse()
		If NetLatency.Collapsed = True Then
			NetLatency.Collapsed = False
		Else
			NetLatency.Collapsed = True
		End If

		If OriginalParent IsNot Nothing Then
			Me.Parent = OriginalParent
			Me.Dock = DockStyle.Bottom
			Me.Height = 25
			Me.UpdateZOrder()
			ExpandedForm.CanClose = True
			ExpandedForm.NetCtl = Nothing
			ExpandedForm.Close()
			ExpandedForm.Dispose()
			ExpandedForm = Nothing
		End If
	End Sub

	''' <summary>
	''' Called only for successful replies. Above the threshold the header turns red and beeps on
	''' every such reply if sound is on; otherwise the colour resets.
	''' </summary>
	Private Sub DoNotify(CurrentValue As Long)
		If _NotifyEnabled = True Then
			If CurrentValue > _NotifyMaxMS Then
				NetLatency.StateNormal.HeaderPrimary.Back.Color1 = Color.Red
				If _NotifySoundEnabled = True Then
					Try
						MessageBeep(New IntPtr(CInt(_DefaultBeepSound)))
					Catch ex As DllNotFoundException
						' No user32 (Mono on Linux): the runtime's own beep.
						Beep()
					End Try
				End If
			Else
				NetLatency.StateNormal.HeaderPrimary.Back.Color1 = Nothing
			End If
		Else
			NetLatency.StateNormal.HeaderPrimary.Back.Color1 = Nothing
		End If
	End Sub

    End Class
