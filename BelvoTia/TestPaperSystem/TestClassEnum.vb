Namespace TestPaperSystem
Public Enum TestClassEnum
    singleTest = 0
    mulTest = 1
    fillTest = 2
    judgeTest = 3
    answer = 4
    ChoiceTest = 5
    readTest = 8
    VRFlow = 10
    upload = 11
    ''' <summary>
    ''' Each member from here on is an alias that reuses an earlier value, so choice equals
    ''' singleTest (0) and compares equal to it.
    ''' </summary>
    choice = singleTest
    ckze = mulTest
    ckxxk = fillTest
    gczmc = judgeTest
    kpkf = answer
    sdghzskx = ChoiceTest
    填空题 = fillTest
    问答题 = answer
End Enum
End Namespace
