''' <summary>
''' The mode a test runs in. Practice and Real are the modes the program runs; the verifiers also
''' compare with the others.
''' </summary>
Public Enum TestMode
    Practice
    Real
    [ReadOnly]
    InputData
    Step1
    Step2
    Simple
    Mistake
    Basic
    Test
    Easy
    Standard
    Mean
    Teacher
End Enum
