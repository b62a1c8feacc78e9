/*
 * Distinguishes two hardware reading kinds: HealthState and CurrentReading.
 */
namespace EvteTo.MP.RestBase.Client.Extensions
{
    public enum HardwareTypeReading
    {
        HealthState,
        CurrentReading
    }
}
