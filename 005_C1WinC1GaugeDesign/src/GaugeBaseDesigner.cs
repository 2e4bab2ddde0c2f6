/*
 * Provides design-time support for gauge components by adding menu verbs to the designer. The
 * verbs open collection editors for the gauge's decorators, face shapes, cover shapes and
 * pointers. They also load or save the gauge or its view as XML, and load a template. The designer
 * passes itself to those editors as both the ITypeDescriptorContext and the IServiceProvider, so
 * _propDesc and the gauge's site answer the editors' requests. The owner is reached only through
 * reflection: its HotElementChanged event toggles the Launch Item Editor verb, and its
 * SuppressStatus property is set while each verb runs. Loads are wrapped in a designer transaction
 * and change notifications; saves are not.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics.CodeAnalysis;
using System.Drawing.Design;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Xml;
using C1.Shared.Design.C1Gauge;
using C1.Util.Localization;

namespace C1.Win.C1Gauge.Design
{
	/// <summary>
	/// Provides base support for C1GaugeBase derived class.
	/// </summary>
	public abstract class GaugeBaseDesigner : ComponentDesigner, ITypeDescriptorContext, IWindowsFormsEditorService
	{
		/// <summary>
		/// Set once in Initialize; every other member reads the component through this field.
		/// </summary>
		private C1GaugeBase _gauge;
		private DesignerVerb _launchEditorVerb;
		/// <summary>
		/// Written by each collection-edit verb before its editor opens, and never cleared. The
		/// ITypeDescriptorContext members therefore report the property opened most recently.
		/// </summary>
		private PropertyDescriptor _propDesc;

		/// <summary>
		/// Initializes the designer with the specified component.
		/// </summary>
		/// <param name="component">
		/// The IComponent to associate the designer with. This component must always be an 
		/// instance of, or derive from, System.ComponentModel.IComponent.
		/// </param>
		public override void Initialize(IComponent component)
		{
			_gauge = (C1GaugeBase)component;
			// Handling the before-change event lets the designer unhook from the old owner before
			// AfterOwnerChanged hooks the new one.
			_gauge.BeforeOwnerChanged += new EventHandler(OnBeforeOwnerChanged);
			_gauge.AfterOwnerChanged += new EventHandler(OnAfterOwnerChanged);
			if (_gauge.Owner != null)
			{
				// A gauge that already has an owner raises no owner-change event here, so the
				// hookup is done directly.
				OnAfterOwnerChanged(this, EventArgs.Empty);
			}
			base.Initialize(component);
			// Inherited read-only components get no verbs, which leaves _launchEditorVerb null;
			// OnHotElementChanged checks for that.
			if (InheritanceAttribute != InheritanceAttribute.InheritedReadOnly)
			{
				_launchEditorVerb = new DesignerVerb(C1Localizer.GetString("Launch Item Editor"), new EventHandler(LaunchEditorVerbMethod));
				Verbs.Add(_launchEditorVerb);
				// Stays disabled until the owner reports a non-null HotElement.
				_launchEditorVerb.Enabled = false;
				Verbs.Add(new DesignerVerb(C1Localizer.GetString("Edit Decorators"), new EventHandler(OnEditDecorators)));
				Verbs.Add(new DesignerVerb(C1Localizer.GetString("Edit Face Shapes"), new EventHandler(OnEditFaceShapes)));
				Verbs.Add(new DesignerVerb(C1Localizer.GetString("Edit Cover Shapes"), new EventHandler(OnEditCoverShapes)));
				Verbs.Add(new DesignerVerb(C1Localizer.GetString("Edit Pointers"), new EventHandler(OnEditPointers)));
				Verbs.Add(new DesignerVerb(C1Localizer.GetString("Load From Template"), new EventHandler(OnLoadFromTemplate)));
				Verbs.Add(new DesignerVerb(C1Localizer.GetString("Save To XML File"), new EventHandler(OnSaveToXmlFile)));
				Verbs.Add(new DesignerVerb(C1Localizer.GetString("Load Appearance"), new EventHandler(OnLoadAppearance)));
				Verbs.Add(new DesignerVerb(C1Localizer.GetString("Save Appearance"), new EventHandler(OnSaveAppearance)));
			}
		}

		/// <summary>
		/// The event is found by name. Owners without a HotElementChanged event are skipped. A
		/// fresh delegate for the same target and method is equal to the one added, so the remove
		/// matches it.
		/// </summary>
		private void OnBeforeOwnerChanged(object sender, EventArgs e)
		{
			object owner = _gauge.Owner;
			if (owner != null)
			{
				EventInfo hotElementChangedEvent = owner.GetType().GetEvent("HotElementChanged");
				if (hotElementChangedEvent != null)
				{
					hotElementChangedEvent.RemoveEventHandler(owner, new EventHandler(OnHotElementChanged));
				}
			}
		}

		private void OnAfterOwnerChanged(object sender, EventArgs e)
		{
			object owner = _gauge.Owner;
			if (owner != null)
			{
				EventInfo hotElementChangedEvent = owner.GetType().GetEvent("HotElementChanged");
				if (hotElementChangedEvent != null)
				{
					hotElementChangedEvent.AddEventHandler(owner, new EventHandler(OnHotElementChanged));
				}
			}
		}

		/// <summary>
		/// Enables the verb exactly when the owner's HotElement value is non-null. If the owner has
		/// no such property, the verb's state is left unchanged.
		/// </summary>
		private void OnHotElementChanged(object sender, EventArgs e)
		{
			object owner = _gauge.Owner;
			if (_launchEditorVerb != null && owner != null)
			{
				PropertyInfo hotElementProperty = owner.GetType().GetProperty("HotElement");
				if (hotElementProperty != null)
				{
					_launchEditorVerb.Enabled = hotElementProperty.GetValue(owner, null) != null;
				}
			}
		}

		/// <summary>
		/// Looks up a public method named OnLaunchEditor and invokes it with no arguments; nothing
		/// happens when the owner or the method is absent.
		/// </summary>
		private void LaunchEditorVerbMethod(object sender, EventArgs e)
		{
			object owner = _gauge.Owner;
			if (owner != null)
			{
				MethodInfo mi = owner.GetType().GetMethod("OnLaunchEditor");
				if (mi != null)
				{
					mi.Invoke(owner, null);
				}
			}
		}

		/// <summary>
		/// Every editing verb follows this pattern: hide the smart-tag panel, suppress the owner's
		/// status, find the property by name and run its editor. The finally block restores the
		/// status even when the editor throws. The value returned by EditValue is discarded.
		/// </summary>
		internal void OnEditDecorators(object sender, EventArgs e)
		{
			HideDesignerActionUI();
			SetSuppressStatus(true);
			try
			{
				// Storing the descriptor lets the editor learn, through ITypeDescriptorContext,
				// which property it edits, and lets change notifications name it.
				_propDesc = TypeDescriptor.GetProperties(_gauge).Find("Decorators", false);
				if (_propDesc != null)
				{
					CollectionEditor editor = _propDesc.GetEditor(typeof(UITypeEditor)) as CollectionEditor;
					editor.EditValue(this, this, _gauge.Decorators);
				}
			}
			finally
			{
				SetSuppressStatus(false);
			}
		}
		
		internal void OnEditFaceShapes(object sender, EventArgs e)
		{
			HideDesignerActionUI();
			SetSuppressStatus(true);
			try
			{
				_propDesc = TypeDescriptor.GetProperties(_gauge).Find("FaceShapes", false);
				if (_propDesc != null)
				{
					CollectionEditor editor = _propDesc.GetEditor(typeof(UITypeEditor)) as CollectionEditor;
					editor.EditValue(this, this, _gauge.FaceShapes);
				}
			}
			finally
			{
				SetSuppressStatus(false);
			}
		}

		internal void OnEditCoverShapes(object sender, EventArgs e)
		{
			HideDesignerActionUI();
			SetSuppressStatus(true);
			try
			{
				_propDesc = TypeDescriptor.GetProperties(_gauge).Find("CoverShapes", false);
				if (_propDesc != null)
				{
					CollectionEditor editor = _propDesc.GetEditor(typeof(UITypeEditor)) as CollectionEditor;
					editor.EditValue(this, this, _gauge.CoverShapes);
				}
			}
			finally
			{
				SetSuppressStatus(false);
			}
		}

		internal void OnEditPointers(object sender, EventArgs e)
		{
			HideDesignerActionUI();
			SetSuppressStatus(true);
			try
			{
				// The Edit Pointers verb edits the MorePointers collection.
				_propDesc = TypeDescriptor.GetProperties(_gauge).Find("MorePointers", false);
				if (_propDesc != null)
				{
					CollectionEditor editor = _propDesc.GetEditor(typeof(UITypeEditor)) as CollectionEditor;
					editor.EditValue(this, this, _gauge.MorePointers);
				}
			}
			finally
			{
				SetSuppressStatus(false);
			}
		}

		internal void OnLoadAppearance(object sender, EventArgs e)
		{
			HideDesignerActionUI();
			SetSuppressStatus(true);
			try
			{
				// Dialog titles use the site name; an unsited gauge falls back to the short type
				// name.
				string name = _gauge.Site != null ? _gauge.Site.Name : GaugeTypeName;
				using (OpenFileDialog dlg = new OpenFileDialog())
				{
					dlg.DefaultExt = ".xml";
					dlg.Filter = C1Localizer.GetString("XML files|*.xml|All files|*.*");
					dlg.Title = string.Format(C1Localizer.GetString("Load {0} View From XML File"), name);
					if (dlg.ShowDialog() == DialogResult.OK)
					{
						// Creates a transaction only when a designer host is available, so the
						// load becomes one undoable unit.
						DesignerTransaction xact = null;
						IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
						if (host != null)
						{
							xact = host.CreateTransaction(string.Format(C1Localizer.GetString("Load {0} View from XML file"), name));
						}
						IComponentChangeService service = (IComponentChangeService)GetService(typeof(IComponentChangeService));
						// Without a change service the load runs with no notifications. If the
						// changing notification is refused, the transaction is cancelled and
						// nothing is loaded.
						if (service == null || RaiseComponentChanging(service))
						{
							try
							{
								// If LoadView throws, the catch block cancels the transaction and
								// shows the error instead of letting it escape, and no changed
								// notification is sent.
								_gauge.LoadView(dlg.FileName);

								if (service != null)
								{
									RaiseComponentChanged(service);
								}
								if (xact != null)
								{
									xact.Commit();
								}
							}
							catch (Exception ex)
							{
								if (xact != null)
								{
									xact.Cancel();
								}
								ShowError(ex);
							}
						}
						else
						{
							if (xact != null)
							{
								xact.Cancel();
							}
						}
					}
				}
			}
			finally
			{
				SetSuppressStatus(false);
			}
		}

		internal void OnSaveAppearance(object sender, EventArgs e)
		{
			HideDesignerActionUI();
			SetSuppressStatus(true);
			try
			{
				string name = _gauge.Site != null ? _gauge.Site.Name : GaugeTypeName;
				using (SaveFileDialog dlg = new SaveFileDialog())
				{
					dlg.DefaultExt = ".xml";
					// For a gauge sited as "gauge1", the suggested name is "gauge1" followed by
					// the localized ".View" suffix.
					dlg.FileName = name + C1Localizer.GetString(".View");
					dlg.Filter = C1Localizer.GetString("XML files|*.xml|All files|*.*");
					dlg.Title = string.Format(C1Localizer.GetString("Save {0} View To XML File"), name);
					if (dlg.ShowDialog() == DialogResult.OK)
					{
						// Saving leaves the component unchanged, so no transaction or change
						// notification is raised.
						_gauge.SaveView(dlg.FileName);
					}
				}
			}
			finally
			{
				SetSuppressStatus(false);
			}
		}

		internal void OnLoadFromTemplate(object sender, EventArgs e)
		{
			HideDesignerActionUI();
			SetSuppressStatus(true);
			try
			{
				// When the helper returns null, nothing is changed.
				XmlDocument doc = C1GaugeDesignerHelper.LoadTemplate(GetTemplateType(), GaugeTypeName);
				if (doc != null)
				{
					DesignerTransaction xact = null;
					IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
					if (host != null)
					{
						string name = _gauge.Site != null ? _gauge.Site.Name : GaugeTypeName;
						xact = host.CreateTransaction(string.Format(C1Localizer.GetString("Load {0} from XML file"), name));
					}
					IComponentChangeService service = (IComponentChangeService)GetService(typeof(IComponentChangeService));
					if (service == null || RaiseComponentChanging(service))
					{
						try
						{
							// Replaces the gauge's content from the template document, using the
							// same transaction and notification sequence as OnLoadAppearance.
							_gauge.Load(doc);

							if (service != null)
							{
								RaiseComponentChanged(service);
							}
							if (xact != null)
							{
								xact.Commit();
							}
						}
						catch (Exception ex)
						{
							if (xact != null)
							{
								xact.Cancel();
							}
							ShowError(ex);
						}
					}
					else
					{
						if (xact != null)
						{
							xact.Cancel();
						}
					}
				}
			}
			finally
			{
				SetSuppressStatus(false);
			}
		}

		internal void OnSaveToXmlFile(object sender, EventArgs e)
		{
			HideDesignerActionUI();
			SetSuppressStatus(true);
			try
			{
				string name = _gauge.Site != null ? _gauge.Site.Name : GaugeTypeName;
				using (SaveFileDialog dlg = new SaveFileDialog())
				{
					dlg.DefaultExt = ".xml";
					// The dialog's DefaultExt supplies ".xml" for the plain site name.
					dlg.FileName = name;
					dlg.Filter = C1Localizer.GetString("XML files|*.xml|All files|*.*");
					dlg.Title = string.Format(C1Localizer.GetString("Save {0} To XML File"), name);
					if (dlg.ShowDialog() == DialogResult.OK)
					{
						_gauge.Save(dlg.FileName);
					}
				}
			}
			finally
			{
				SetSuppressStatus(false);
			}
		}

		private string GaugeTypeName {
			get {
				// Takes the text after the last dot of the full type name, so "A.B.MyGauge" yields
				// "MyGauge". A name with no dot gives an index of -1, so the whole name is kept.
				string name = _gauge.GetType().ToString();
				return name.Substring(name.LastIndexOf('.') + 1);
			}
		}

		/// <summary>
		/// Returns false only when the change service throws InvalidOperationException or
		/// CheckoutException, after showing it; other exceptions propagate to the caller.
		/// </summary>
		private bool RaiseComponentChanging(IComponentChangeService service) {
			bool status = false;
			try {
				// A null member descriptor marks the whole component as changing, not a single
				// property.
				service.OnComponentChanging(_gauge, null);
				status = true;
			} catch (InvalidOperationException ex) {
				ShowError(ex);
			} catch (CheckoutException ex) {
				ShowError(ex);
			}
			return status;
		}

		private void RaiseComponentChanged(IComponentChangeService service) {
			// Null member and null old and new values report a change to the whole component.
			service.OnComponentChanged(_gauge, null, null, null);
		}

		private void HideDesignerActionUI()
		{
			DesignerActionUIService actionUIService = (DesignerActionUIService)GetService(typeof(DesignerActionUIService));
			if (actionUIService != null)
			{
				// Closes the smart-tag panel so it does not stay open behind the dialog or editor
				// that follows.
				actionUIService.HideUI(Component);
			}
		}

		/// <summary>
		/// Silently does nothing when there is no owner or the owner has no SuppressStatus
		/// property. Callers set true and reset false in a finally block, so the two calls stay
		/// paired.
		/// </summary>
		private void SetSuppressStatus(bool suppress)
		{
			object owner = _gauge.Owner;
			if (owner != null)
			{
				PropertyInfo suppressStatus = owner.GetType().GetProperty("SuppressStatus");
				if (suppressStatus != null)
				{
					suppressStatus.SetValue(owner, suppress, null);
				}
			}
		}

		private void ShowError(Exception e)
		{
			// With no IUIService the error is neither shown nor rethrown.
			IUIService service = (IUIService)GetService(typeof(IUIService));
			if (service != null)
			{
				service.ShowError(e);
			}
		}

		// ** IServiceProvider

		object IServiceProvider.GetService(Type serviceType)
		{
			// Answering the editor-service request with this designer routes editors' dialogs
			// through ShowDialog below. Every other service comes from the gauge's site, or is
			// null when the gauge is unsited.
			if (serviceType == typeof(IWindowsFormsEditorService))
			{
				return this;
			}
			ISite site = _gauge.Site;
			if (site != null)
			{
				return site.GetService(serviceType);
			}
			return null;
		}

		// ** ITypeDescriptorContext

		IContainer ITypeDescriptorContext.Container {
			get {
				ISite site = _gauge.Site;
				if (site == null) {
					return null;
				}
				return site.Container;
			}
		}

		object ITypeDescriptorContext.Instance {
			get {
				return _gauge;
			}
		}

		PropertyDescriptor ITypeDescriptorContext.PropertyDescriptor {
			get {
				return _propDesc;
			}
		}

		/// <summary>
		/// Unlike RaiseComponentChanging, this returns false when no change service exists, and it
		/// catches only InvalidOperationException.
		/// </summary>
		bool ITypeDescriptorContext.OnComponentChanging() {
			IComponentChangeService service = (IComponentChangeService)GetService(typeof(IComponentChangeService));
			bool status = false;
			if (service != null) {
				try {
					service.OnComponentChanging(_gauge, _propDesc);
					status = true;
				} catch (InvalidOperationException ex) {
					ShowError(ex);
				}
			}
			return status;
		}

		void ITypeDescriptorContext.OnComponentChanged() {
			IComponentChangeService service = (IComponentChangeService)GetService(typeof(IComponentChangeService));
			if (service != null) {
				// Names the property last opened by a verb, so the change is attributed to that
				// collection.
				service.OnComponentChanged(_gauge, _propDesc, null, null);
			}
		}

		// ** IWindowsFormsEditorService

		void IWindowsFormsEditorService.DropDownControl(Control control) {
		}

		/// <summary>
		/// Both drop-down members are empty, so a drop-down editor given this provider returns at
		/// once; only modal dialogs are supported.
		/// </summary>
		void IWindowsFormsEditorService.CloseDropDown() {
		}

		DialogResult IWindowsFormsEditorService.ShowDialog(Form dialog) {
			// The dialog is shown without an owner window, and its result is passed back to the
			// calling editor.
			return dialog.ShowDialog();
		}

		/// <summary>
		/// Gets the <see cref="C1.Shared.Design.C1Gauge.GaugeTemplateType"/> corresponding to this gauge component.
		/// </summary>
		/// <returns>
		/// Returns the <see cref="C1.Shared.Design.C1Gauge.GaugeTemplateType"/> corresponding to this gauge component.
		/// </returns>
		internal abstract GaugeTemplateType GetTemplateType();
	}

	// ------------------------------------------------------------------------

	/// <summary>
	/// Provides design-time support for the C1RadialGauge.
	/// </summary>
	public class RadialGaugeDesigner : GaugeBaseDesigner
	{
		/// <summary>
		/// Gets the <see cref="C1.Shared.Design.C1Gauge.GaugeTemplateType"/> corresponding to this gauge component.
		/// </summary>
		/// <returns>
		/// Returns the <see cref="C1.Shared.Design.C1Gauge.GaugeTemplateType"/> corresponding to this gauge component.
		/// </returns>
		internal override GaugeTemplateType GetTemplateType() {
			// The template type chooses which template set OnLoadFromTemplate passes to
			// LoadTemplate.
			return GaugeTemplateType.Radial;
		}
	}

	/// <summary>
	/// Provides design-time support for the C1LinearGauge.
	/// </summary>
	public class LinearGaugeDesigner : GaugeBaseDesigner
	{
		/// <summary>
		/// Gets the <see cref="C1.Shared.Design.C1Gauge.GaugeTemplateType"/> corresponding to this gauge component.
		/// </summary>
		/// <returns>
		/// Returns the <see cref="C1.Shared.Design.C1Gauge.GaugeTemplateType"/> corresponding to this gauge component.
		/// </returns>
		internal override GaugeTemplateType GetTemplateType() {
			return GaugeTemplateType.Linear;
		}
	}
}
