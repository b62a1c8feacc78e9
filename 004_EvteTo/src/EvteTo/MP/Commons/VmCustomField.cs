/*
 * Holds a name string, a value string and an integer key.
 */
using System;

namespace EvteTo.MP.Commons
{
public class VmCustomField
{
    public string nameField = String.Empty;
    public string valueField = String.Empty;
    /// <summary>
    /// Starts at Int32.MinValue, not zero, until a caller assigns it.
    /// </summary>
    public int keyDef = Int32.MinValue;
}
}
