namespace TestPlanPlugin
{
    public enum DevicePowerTypeEnum
    {
        PowerSupply,
        Battery
    }
    public enum MeasAveragingTypeEnum
    {
        Mean,
        Percentile_95th,
        Max
    }
    public enum FTMAPI
    {
        Legacy,
        RFFTM
    }
    public enum FilterProperty
    {
        VicTech,
        VicBand,
        AggBand,
        Chan,
        Bandwidth,
        AggBandwidth,
        AggTech,
        ActiveSlot,
        AggActiveSlot,
        ID,
        AggID,
        PollType,
        SelfDesense
    };
}
