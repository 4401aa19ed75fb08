''' <summary>The side-rail anti-sag rule's own interface. The class names none of its members with Implements, so
''' it has none; its automation members are the public properties ComClass exposes.</summary>
Public Interface _TalvedexSideRailAntiSag
End Interface
