namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
	/// <summary>
	/// Interface for classes used by ApplicationBuilderWizard
	/// </summary>
    public interface IApplicationBuilderWizardStep
	{
		/// <summary>
		/// Initializes step's model from the given application model.
		/// </summary>
        void LoadFromModel(ADFWebApplication model);
	}

	/// <summary>
	/// Specifies various states of ApplicationBuilderWizard. 
	/// </summary>
	public enum WizardMode
	{
		/// <summary>
		/// Wizard was called to create a new application.
		/// </summary>
		New,
		/// <summary>
		/// Wizard was called to edit existing application.
		/// </summary>
		Edit,
		NewApplication = New, EditApplication = Edit, EditSite = Edit
	}
}
