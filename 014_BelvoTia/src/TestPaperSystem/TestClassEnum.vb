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
End Enum
End Namespace
