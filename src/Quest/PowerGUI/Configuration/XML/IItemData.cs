namespace Quest.PowerGUI.Configuration.XML
{
    /// <summary>
    /// An item whose data can be read and written as one string.
    /// </summary>
    public interface IItemData
    {
        string GetDataAsString();
        void SetDataAsString(string data);
    }
}
