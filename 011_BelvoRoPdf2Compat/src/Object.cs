namespace BelvoRo.Pdf
{
	/// <summary>
	/// The PDF object under the name the applications keep it by (AppDataManagerClass.GetPdf).
	/// </summary>
	public class Object : BelvoRo.Pdf2.Compat.PdfObject
	{
	}
}
