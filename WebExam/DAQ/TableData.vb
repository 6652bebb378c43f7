Namespace DAQ.TableData
    ''' <summary>单选题：表 "t0"（schema.sql 中 t0 的全部列）。</summary>
    Public Class T0Data
        Inherits DataSet
    End Class

    ''' <summary>多选题：表 "t1"。</summary>
    Public Class T1Data
        Inherits DataSet
    End Class

    ''' <summary>填空题：表 "t2"。</summary>
    Public Class T2Data
        Inherits DataSet
    End Class

    ''' <summary>判断题：表 "t3"。</summary>
    Public Class T3Data
        Inherits DataSet
    End Class

    ''' <summary>问答题：表 "t4"。</summary>
    Public Class T4Data
        Inherits DataSet
    End Class

    ''' <summary>选择题：表 "t5"。</summary>
    Public Class T5Data
        Inherits DataSet
    End Class

    ''' <summary>题库用户：表 "StoreUsers"，列 userId、userName。</summary>
    Public Class StoreUsersData
        Inherits DataSet
    End Class
End Namespace
