Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' 設定の保存。Mono では保存のあとに残ったものが後のガベージコレクションで user.config を書き換え、
        ''' 保存した値が失われることがあるため、保存の直後にそれを片付けます。
        ''' </summary>
        Public Overrides Sub Save()
            MyBase.Save()
            ' Order matters: Collect queues the finalizers, and WaitForPendingFinalizers blocks
            ' until they have run.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Sub

    End Class

End Namespace
