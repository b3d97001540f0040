namespace LocalCacheDateVersion.My
{
    /// <summary>What Visual Basic generates as My.MyProject and C# does not: the machine's file system.</summary>
    internal static class MyProject
    {
        internal static readonly Microsoft.VisualBasic.Devices.Computer Computer = new Microsoft.VisualBasic.Devices.Computer();
    }
}
