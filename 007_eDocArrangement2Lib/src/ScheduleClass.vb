''' <summary>
''' スケジュールの実行時刻を管理する。EntryJob で登録し、NextTime で実行時刻になったものを実行待ちにする。
''' CheckSchedule は実行待ちの先頭のキー（なければ空文字）を返し、EndJob で先頭を実行待ちから外す。
''' </summary>
Public Class ScheduleClass

    Public Enum enumTimerType
        ''' <summary>一定間隔（値は秒数）</summary>
        Interval
        ''' <summary>時刻指定（値は HH:mm:ss）</summary>
        FixedTime
    End Enum

    Private ReadOnly mLock As New Object
    Private mJobs As New DataClass
    Private mQueue As New List(Of String)

    ''' <summary>
    ''' ジョブを登録し、そのジョブのデータを返す。同じキーを時刻指定で複数回登録すると時刻毎に別のジョブになる。
    ''' </summary>
    Public Function EntryJob(ByVal aKey As String, ByVal aType As enumTimerType, ByVal aValue As String) As DataClass
        SyncLock mLock
            Dim job As DataClass = mJobs.CreateThread("")
            job.AddData(aKey, "Key")
            job.AddData(CInt(aType).ToString(), "Type")
            job.AddData(aValue, "Value")
            Dim now As DateTime = DateTime.Now
            If aType = enumTimerType.Interval Then
                job.AddData(now.AddSeconds(GetIntervalSeconds(job)).ToString("o"), "NextTime")
            Else
                Dim time As DateTime = DateTime.Today.Add(TimeSpan.Parse(aValue))
                If time <= now Then time = time.AddDays(1)
                job.AddData(time.ToString("o"), "NextTime")
            End If
            job.CreateThread("NoExec")
            Return job
        End SyncLock
    End Function

    ''' <summary>
    ''' 一定間隔のジョブに実行しない時間帯（"HH:mm～HH:mm"）を加える。
    ''' </summary>
    Public Sub AddNoExec(ByVal aJob As DataClass, ByVal aPeriod As String)
        SyncLock mLock
            aJob.Thread("NoExec").AddData(aPeriod, "")
        End SyncLock
    End Sub

    ''' <summary>
    ''' "時:分:秒" を秒数にする。
    ''' </summary>
    Public Function ChangeSecond(ByVal aTime As String) As Long
        Dim seconds As Long = 0
        For Each part As String In aTime.Split(":"c)
            Dim value As Long
            Long.TryParse(part.Trim(), value)
            seconds = seconds * 60 + value
        Next
        Return seconds
    End Function

    ''' <summary>
    ''' 実行時刻になったジョブを実行待ちに加え、次の実行時刻に進める。実行しない時間帯のものは実行待ちにしない。
    ''' </summary>
    Public Sub NextTime()
        SyncLock mLock
            Dim now As DateTime = DateTime.Now
            For Each jobKey As String In mJobs.Key
                Dim job As DataClass = mJobs.Thread(jobKey)
                Dim nextTime As DateTime = DateTime.Parse(job.DataValue("NextTime"), Nothing, Globalization.DateTimeStyles.RoundtripKind)
                If nextTime > now Then Continue For
                If Not IsNoExecTime(job, now) AndAlso Not mQueue.Contains(job.DataValue("Key")) Then
                    mQueue.Add(job.DataValue("Key"))
                End If
                If CInt(job.DataValue("Type")) = enumTimerType.Interval Then
                    Dim interval As Long = GetIntervalSeconds(job)
                    Do While nextTime <= now
                        nextTime = nextTime.AddSeconds(interval)
                    Loop
                Else
                    Do While nextTime <= now
                        nextTime = nextTime.AddDays(1)
                    Loop
                End If
                job.AddData(nextTime.ToString("o"), "NextTime")
            Next
        End SyncLock
    End Sub

    Public ReadOnly Property CheckSchedule As String
        Get
            SyncLock mLock
                If mQueue.Count = 0 Then Return ""
                Return mQueue(0)
            End SyncLock
        End Get
    End Property

    Public Sub EndJob()
        SyncLock mLock
            If mQueue.Count > 0 Then mQueue.RemoveAt(0)
        End SyncLock
    End Sub

    Private Function GetIntervalSeconds(ByVal aJob As DataClass) As Long
        Dim seconds As Long
        Long.TryParse(aJob.DataValue("Value"), seconds)
        ' 0 秒以下では次の時刻に進まないため 1 秒にする
        Return Math.Max(1L, seconds)
    End Function

    Private Function IsNoExecTime(ByVal aJob As DataClass, ByVal aNow As DateTime) As Boolean
        Dim current As Integer = aNow.Hour * 60 + aNow.Minute
        With aJob.Thread("NoExec")
            For Each key As String In .Key
                Dim period As String() = .DataValue(key).Split("～"c)
                If period.Length = 2 AndAlso ToMinutes(period(0)) <= current AndAlso current < ToMinutes(period(1)) Then
                    Return True
                End If
            Next
        End With
        Return False
    End Function

    ''' <summary>
    ''' "HH:mm" を 0 時からの分にする（"24:00" は 1440）。
    ''' </summary>
    Private Function ToMinutes(ByVal aTime As String) As Integer
        Dim parts As String() = aTime.Trim().Split(":"c)
        Dim hour, minute As Integer
        Integer.TryParse(parts(0), hour)
        If parts.Length > 1 Then Integer.TryParse(parts(1), minute)
        Return hour * 60 + minute
    End Function

End Class
