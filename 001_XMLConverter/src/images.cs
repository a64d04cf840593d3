namespace XMLConverter
{
    /// <summary>
    /// The image holder under the name DataGridViewPrintPreview uses for it.
    /// </summary>
    public class images : ImagingVariables
    {
    }
}
