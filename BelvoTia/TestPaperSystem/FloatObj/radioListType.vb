Namespace TestPaperSystem.FloatObj
''' <summary>
''' Radio option numbering styles. getNewValueForGroup produces their code/label pairs, and
''' getRLTForGroup infers a style from a label.
''' </summary>
Public Enum radioListType
    upper_alpha = 1
    lower_alpha = 2
    bracket_number = 3
    bracket_upper_alpha = 4
    bracket_lower_alpha = 5
    number = 6
    china_yn = 7
    china_tf = 8
    english_tf = 9
    english_TrueFalse = 10
    english_YN = 11
    english_YesNo = 12
End Enum
End Namespace
