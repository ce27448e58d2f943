namespace Wellalor.Tables.RevitAddin
{
    /// <summary>
    /// What the external event handler does with a ModelessCommandData.
    /// </summary>
    public enum ModelessCommandType
    {
        // Arguments: [0] Action, [1] owner window, [2] with progress bar.
        RunActionWithProgress
    }
}
