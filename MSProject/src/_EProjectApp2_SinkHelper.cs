/*
 * Receives the events of the _EProjectApp2 interface and passes each one to a delegate kept in a
 * matching public field. Code in the same assembly creates the helper through its internal
 * constructor, which sets every delegate field to null and m_dwCookie to 0, and then assigns only
 * the delegates it wants called. Each interface method checks its own field: when the field is set
 * it invokes the delegate with the arguments unchanged, and when it is null the call just returns.
 * Parameters passed by ref carry a handler's changes back to whoever raised the event.
 */
namespace MSProject
{
	using System.Runtime.InteropServices;

	/// <summary>
	/// With ClassInterfaceType.None no class interface is generated, so COM callers reach this
	/// object only through the interfaces it implements, here _EProjectApp2.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class _EProjectApp2_SinkHelper : MSProject._EProjectApp2
	{
		/// <summary>
		/// Each delegate field pairs with the interface method of the same stem. Null means nobody
		/// is listening, and that method then returns without doing anything. The fields are
		/// public, so a handler can be swapped or cleared at any time by assigning the field.
		/// </summary>
		public MSProject._EProjectApp2_NewProjectEventHandler m_NewProjectDelegate;

		/// <summary>
		/// The delegate types for the Before...Delete, Before...Change and Before...New events take
		/// a ref bool. Whatever the handler writes to it is what the caller reads back.
		/// </summary>
		public MSProject._EProjectApp2_ProjectBeforeTaskDeleteEventHandler m_ProjectBeforeTaskDeleteDelegate;

		public MSProject._EProjectApp2_ProjectBeforeResourceDeleteEventHandler m_ProjectBeforeResourceDeleteDelegate;

		public MSProject._EProjectApp2_ProjectBeforeAssignmentDeleteEventHandler m_ProjectBeforeAssignmentDeleteDelegate;

		public MSProject._EProjectApp2_ProjectBeforeTaskChangeEventHandler m_ProjectBeforeTaskChangeDelegate;

		public MSProject._EProjectApp2_ProjectBeforeResourceChangeEventHandler m_ProjectBeforeResourceChangeDelegate;

		public MSProject._EProjectApp2_ProjectBeforeAssignmentChangeEventHandler m_ProjectBeforeAssignmentChangeDelegate;

		public MSProject._EProjectApp2_ProjectBeforeTaskNewEventHandler m_ProjectBeforeTaskNewDelegate;

		public MSProject._EProjectApp2_ProjectBeforeResourceNewEventHandler m_ProjectBeforeResourceNewDelegate;

		public MSProject._EProjectApp2_ProjectBeforeAssignmentNewEventHandler m_ProjectBeforeAssignmentNewDelegate;

		/// <summary>
		/// ProjectBeforeClose and ProjectBeforePrint have the same shape, an object plus a ref
		/// bool, as the other early Before events.
		/// </summary>
		public MSProject._EProjectApp2_ProjectBeforeCloseEventHandler m_ProjectBeforeCloseDelegate;

		public MSProject._EProjectApp2_ProjectBeforePrintEventHandler m_ProjectBeforePrintDelegate;

		public MSProject._EProjectApp2_ProjectBeforeSaveEventHandler m_ProjectBeforeSaveDelegate;

		public MSProject._EProjectApp2_ProjectCalculateEventHandler m_ProjectCalculateDelegate;

		public MSProject._EProjectApp2_WindowGoalAreaChangeEventHandler m_WindowGoalAreaChangeDelegate;

		public MSProject._EProjectApp2_WindowSelectionChangeEventHandler m_WindowSelectionChangeDelegate;

		public MSProject._EProjectApp2_WindowBeforeViewChangeEventHandler m_WindowBeforeViewChangeDelegate;

		public MSProject._EProjectApp2_WindowViewChangeEventHandler m_WindowViewChangeDelegate;

		public MSProject._EProjectApp2_WindowActivateEventHandler m_WindowActivateDelegate;

		public MSProject._EProjectApp2_WindowDeactivateEventHandler m_WindowDeactivateDelegate;

		public MSProject._EProjectApp2_WindowSidepaneDisplayChangeEventHandler m_WindowSidepaneDisplayChangeDelegate;

		public MSProject._EProjectApp2_WindowSidepaneTaskChangeEventHandler m_WindowSidepaneTaskChangeDelegate;

		public MSProject._EProjectApp2_WorkpaneDisplayChangeEventHandler m_WorkpaneDisplayChangeDelegate;

		public MSProject._EProjectApp2_LoadWebPageEventHandler m_LoadWebPageDelegate;

		public MSProject._EProjectApp2_ProjectAfterSaveEventHandler m_ProjectAfterSaveDelegate;

		public MSProject._EProjectApp2_ProjectTaskNewEventHandler m_ProjectTaskNewDelegate;

		public MSProject._EProjectApp2_ProjectResourceNewEventHandler m_ProjectResourceNewDelegate;

		public MSProject._EProjectApp2_ProjectAssignmentNewEventHandler m_ProjectAssignmentNewDelegate;

		/// <summary>
		/// The baseline delegates take the nine and six argument lists of their interface methods,
		/// in the same order.
		/// </summary>
		public MSProject._EProjectApp2_ProjectBeforeSaveBaselineEventHandler m_ProjectBeforeSaveBaselineDelegate;

		public MSProject._EProjectApp2_ProjectBeforeClearBaselineEventHandler m_ProjectBeforeClearBaselineDelegate;

		/// <summary>
		/// The delegates with the suffix 2 take an EventInfo object in place of the ref bool of
		/// their earlier counterparts. A handler works on that object instead of assigning to a
		/// by-ref argument.
		/// </summary>
		public MSProject._EProjectApp2_ProjectBeforeClose2EventHandler m_ProjectBeforeClose2Delegate;

		public MSProject._EProjectApp2_ProjectBeforePrint2EventHandler m_ProjectBeforePrint2Delegate;

		public MSProject._EProjectApp2_ProjectBeforeSave2EventHandler m_ProjectBeforeSave2Delegate;

		public MSProject._EProjectApp2_ProjectBeforeTaskDelete2EventHandler m_ProjectBeforeTaskDelete2Delegate;

		public MSProject._EProjectApp2_ProjectBeforeResourceDelete2EventHandler m_ProjectBeforeResourceDelete2Delegate;

		public MSProject._EProjectApp2_ProjectBeforeAssignmentDelete2EventHandler m_ProjectBeforeAssignmentDelete2Delegate;

		public MSProject._EProjectApp2_ProjectBeforeTaskChange2EventHandler m_ProjectBeforeTaskChange2Delegate;

		public MSProject._EProjectApp2_ProjectBeforeResourceChange2EventHandler m_ProjectBeforeResourceChange2Delegate;

		public MSProject._EProjectApp2_ProjectBeforeAssignmentChange2EventHandler m_ProjectBeforeAssignmentChange2Delegate;

		public MSProject._EProjectApp2_ProjectBeforeTaskNew2EventHandler m_ProjectBeforeTaskNew2Delegate;

		public MSProject._EProjectApp2_ProjectBeforeResourceNew2EventHandler m_ProjectBeforeResourceNew2Delegate;

		public MSProject._EProjectApp2_ProjectBeforeAssignmentNew2EventHandler m_ProjectBeforeAssignmentNew2Delegate;

		/// <summary>
		/// ApplicationBeforeClose is the one event with no project, window or item argument. Its
		/// delegate receives only the EventInfo.
		/// </summary>
		public MSProject._EProjectApp2_ApplicationBeforeCloseEventHandler m_ApplicationBeforeCloseDelegate;

		/// <summary>
		/// The constructor sets m_dwCookie to 0, and no method in this class reads or writes it
		/// after that.
		/// </summary>
		public int m_dwCookie;

		/// <summary>
		/// If no handler is set the event is ignored. Otherwise the project argument is passed
		/// straight through to the delegate.
		/// </summary>
		public void NewProject(MSProject.Project a)
		{
			if (m_NewProjectDelegate != null) {
				m_NewProjectDelegate.Invoke(a);
				return;
			}
		}

		/// <summary>
		/// b is passed by ref to the delegate, so a value the handler assigns reaches the caller.
		/// With no handler, b keeps the value it came in with.
		/// </summary>
		public void ProjectBeforeTaskDelete(MSProject.Task a, ref bool b)
		{
			if (m_ProjectBeforeTaskDeleteDelegate != null) {
				m_ProjectBeforeTaskDeleteDelegate.Invoke(a, ref b);
				return;
			}
		}

		public void ProjectBeforeResourceDelete(MSProject.Resource a, ref bool b)
		{
			if (m_ProjectBeforeResourceDeleteDelegate != null) {
				m_ProjectBeforeResourceDeleteDelegate.Invoke(a, ref b);
				return;
			}
		}

		public void ProjectBeforeAssignmentDelete(MSProject.Assignment a, ref bool b)
		{
			if (m_ProjectBeforeAssignmentDeleteDelegate != null) {
				m_ProjectBeforeAssignmentDeleteDelegate.Invoke(a, ref b);
				return;
			}
		}

		/// <summary>
		/// The field identifier b and the value c go through unchanged. Only d is by ref, so d is
		/// the one argument whose change the handler can send back.
		/// </summary>
		public void ProjectBeforeTaskChange(MSProject.Task a, MSProject.PjField b, object c, ref bool d)
		{
			if (m_ProjectBeforeTaskChangeDelegate != null) {
				m_ProjectBeforeTaskChangeDelegate.Invoke(a, b, c, ref d);
				return;
			}
		}

		public void ProjectBeforeResourceChange(MSProject.Resource a, MSProject.PjField b, object c, ref bool d)
		{
			if (m_ProjectBeforeResourceChangeDelegate != null) {
				m_ProjectBeforeResourceChangeDelegate.Invoke(a, b, c, ref d);
				return;
			}
		}

		/// <summary>
		/// Same as the task and resource versions, except that the field identifier has type
		/// PjAssignmentField instead of PjField.
		/// </summary>
		public void ProjectBeforeAssignmentChange(MSProject.Assignment a, MSProject.PjAssignmentField b, object c, ref bool d)
		{
			if (m_ProjectBeforeAssignmentChangeDelegate != null) {
				m_ProjectBeforeAssignmentChangeDelegate.Invoke(a, b, c, ref d);
				return;
			}
		}

		/// <summary>
		/// The Before...New events pass the owning project rather than an item, together with a
		/// by-ref flag that the handler may change.
		/// </summary>
		public void ProjectBeforeTaskNew(MSProject.Project a, ref bool b)
		{
			if (m_ProjectBeforeTaskNewDelegate != null) {
				m_ProjectBeforeTaskNewDelegate.Invoke(a, ref b);
				return;
			}
		}

		public void ProjectBeforeResourceNew(MSProject.Project a, ref bool b)
		{
			if (m_ProjectBeforeResourceNewDelegate != null) {
				m_ProjectBeforeResourceNewDelegate.Invoke(a, ref b);
				return;
			}
		}

		public void ProjectBeforeAssignmentNew(MSProject.Project a, ref bool b)
		{
			if (m_ProjectBeforeAssignmentNewDelegate != null) {
				m_ProjectBeforeAssignmentNewDelegate.Invoke(a, ref b);
				return;
			}
		}

		public void ProjectBeforeClose(MSProject.Project a, ref bool b)
		{
			if (m_ProjectBeforeCloseDelegate != null) {
				m_ProjectBeforeCloseDelegate.Invoke(a, ref b);
				return;
			}
		}

		public void ProjectBeforePrint(MSProject.Project a, ref bool b)
		{
			if (m_ProjectBeforePrintDelegate != null) {
				m_ProjectBeforePrintDelegate.Invoke(a, ref b);
				return;
			}
		}

		/// <summary>
		/// b is passed by value and c by ref. If the handler assigns to b it stays local to the
		/// handler, while a new value for c goes back to the caller.
		/// </summary>
		public void ProjectBeforeSave(MSProject.Project a, bool b, ref bool c)
		{
			if (m_ProjectBeforeSaveDelegate != null) {
				m_ProjectBeforeSaveDelegate.Invoke(a, b, ref c);
				return;
			}
		}

		/// <summary>
		/// ProjectCalculate has no by-ref argument, so nothing the handler does is returned through
		/// this call.
		/// </summary>
		public void ProjectCalculate(MSProject.Project a)
		{
			if (m_ProjectCalculateDelegate != null) {
				m_ProjectCalculateDelegate.Invoke(a);
				return;
			}
		}

		/// <summary>
		/// The int b is forwarded as it is. This class does not check its range.
		/// </summary>
		public void WindowGoalAreaChange(MSProject.Window a, int b)
		{
			if (m_WindowGoalAreaChangeDelegate != null) {
				m_WindowGoalAreaChangeDelegate.Invoke(a, b);
				return;
			}
		}

		public void WindowSelectionChange(MSProject.Window a, MSProject.Selection b, object c)
		{
			if (m_WindowSelectionChangeDelegate != null) {
				m_WindowSelectionChangeDelegate.Invoke(a, b, c);
				return;
			}
		}

		/// <summary>
		/// Both View arguments, the bool and the EventInfo are forwarded in the order they were
		/// received. The delegate signature must keep that same order.
		/// </summary>
		public void WindowBeforeViewChange(MSProject.Window a, MSProject.View b, MSProject.View c, bool d, MSProject.EventInfo e)
		{
			if (m_WindowBeforeViewChangeDelegate != null) {
				m_WindowBeforeViewChangeDelegate.Invoke(a, b, c, d, e);
				return;
			}
		}

		/// <summary>
		/// This has the same four leading arguments as WindowBeforeViewChange but no EventInfo.
		/// </summary>
		public void WindowViewChange(MSProject.Window a, MSProject.View b, MSProject.View c, bool d)
		{
			if (m_WindowViewChangeDelegate != null) {
				m_WindowViewChangeDelegate.Invoke(a, b, c, d);
				return;
			}
		}

		public void WindowActivate(MSProject.Window a)
		{
			if (m_WindowActivateDelegate != null) {
				m_WindowActivateDelegate.Invoke(a);
				return;
			}
		}

		public void WindowDeactivate(MSProject.Window a)
		{
			if (m_WindowDeactivateDelegate != null) {
				m_WindowDeactivateDelegate.Invoke(a);
				return;
			}
		}

		/// <summary>
		/// The bool b is passed by value, so the handler cannot change it for the caller.
		/// </summary>
		public void WindowSidepaneDisplayChange(MSProject.Window a, bool b)
		{
			if (m_WindowSidepaneDisplayChangeDelegate != null) {
				m_WindowSidepaneDisplayChangeDelegate.Invoke(a, b);
				return;
			}
		}

		public void WindowSidepaneTaskChange(MSProject.Window a, int b, bool c)
		{
			if (m_WindowSidepaneTaskChangeDelegate != null) {
				m_WindowSidepaneTaskChangeDelegate.Invoke(a, b, c);
				return;
			}
		}

		/// <summary>
		/// This is the one window-related event that has no Window argument, only a bool.
		/// </summary>
		public void WorkpaneDisplayChange(bool a)
		{
			if (m_WorkpaneDisplayChangeDelegate != null) {
				m_WorkpaneDisplayChangeDelegate.Invoke(a);
				return;
			}
		}

		/// <summary>
		/// b is a ref string. A handler can replace it, and the caller then sees the new string.
		/// With no handler the original reference stays.
		/// </summary>
		public void LoadWebPage(MSProject.Window a, ref string b)
		{
			if (m_LoadWebPageDelegate != null) {
				m_LoadWebPageDelegate.Invoke(a, ref b);
				return;
			}
		}

		/// <summary>
		/// There are no arguments, so the delegate is invoked with none and can only react to the
		/// event.
		/// </summary>
		public void ProjectAfterSave()
		{
			if (m_ProjectAfterSaveDelegate != null) {
				m_ProjectAfterSaveDelegate.Invoke();
				return;
			}
		}

		/// <summary>
		/// The int b is handed to the delegate as it is. The same pattern holds for the resource
		/// and assignment variants below.
		/// </summary>
		public void ProjectTaskNew(MSProject.Project a, int b)
		{
			if (m_ProjectTaskNewDelegate != null) {
				m_ProjectTaskNewDelegate.Invoke(a, b);
				return;
			}
		}

		public void ProjectResourceNew(MSProject.Project a, int b)
		{
			if (m_ProjectResourceNewDelegate != null) {
				m_ProjectResourceNewDelegate.Invoke(a, b);
				return;
			}
		}

		public void ProjectAssignmentNew(MSProject.Project a, int b)
		{
			if (m_ProjectAssignmentNewDelegate != null) {
				m_ProjectAssignmentNewDelegate.Invoke(a, b);
				return;
			}
		}

		/// <summary>
		/// All nine arguments are forwarded positionally, none by ref, so any change the handler
		/// wants to report must go through the EventInfo object i.
		/// </summary>
		public void ProjectBeforeSaveBaseline(MSProject.Project a, bool b, MSProject.PjBaselines c, MSProject.PjSaveBaselineFrom d, MSProject.PjSaveBaselineTo e, bool f, bool g, bool h, MSProject.EventInfo i)
		{
			if (m_ProjectBeforeSaveBaselineDelegate != null) {
				m_ProjectBeforeSaveBaselineDelegate.Invoke(a, b, c, d, e, f, g, h, i);
				return;
			}
		}

		/// <summary>
		/// The clear-baseline event uses the same argument layout without the PjSaveBaselineFrom
		/// and two of the bools. The EventInfo comes last as f.
		/// </summary>
		public void ProjectBeforeClearBaseline(MSProject.Project a, bool b, MSProject.PjBaselines c, MSProject.PjSaveBaselineTo d, bool e, MSProject.EventInfo f)
		{
			if (m_ProjectBeforeClearBaselineDelegate != null) {
				m_ProjectBeforeClearBaselineDelegate.Invoke(a, b, c, d, e, f);
				return;
			}
		}

		/// <summary>
		/// The EventInfo reference b is forwarded, not copied here, so any change the handler makes
		/// to that object is visible to the caller.
		/// </summary>
		public void ProjectBeforeClose2(MSProject.Project a, MSProject.EventInfo b)
		{
			if (m_ProjectBeforeClose2Delegate != null) {
				m_ProjectBeforeClose2Delegate.Invoke(a, b);
				return;
			}
		}

		public void ProjectBeforePrint2(MSProject.Project a, MSProject.EventInfo b)
		{
			if (m_ProjectBeforePrint2Delegate != null) {
				m_ProjectBeforePrint2Delegate.Invoke(a, b);
				return;
			}
		}

		/// <summary>
		/// Unlike ProjectBeforeSave, the by-ref bool is replaced by the EventInfo c. The by-value
		/// bool b is still forwarded.
		/// </summary>
		public void ProjectBeforeSave2(MSProject.Project a, bool b, MSProject.EventInfo c)
		{
			if (m_ProjectBeforeSave2Delegate != null) {
				m_ProjectBeforeSave2Delegate.Invoke(a, b, c);
				return;
			}
		}

		/// <summary>
		/// The 2 variants for delete, change and new all follow this pattern. The item or project
		/// goes first and the EventInfo last.
		/// </summary>
		public void ProjectBeforeTaskDelete2(MSProject.Task a, MSProject.EventInfo b)
		{
			if (m_ProjectBeforeTaskDelete2Delegate != null) {
				m_ProjectBeforeTaskDelete2Delegate.Invoke(a, b);
				return;
			}
		}

		public void ProjectBeforeResourceDelete2(MSProject.Resource a, MSProject.EventInfo b)
		{
			if (m_ProjectBeforeResourceDelete2Delegate != null) {
				m_ProjectBeforeResourceDelete2Delegate.Invoke(a, b);
				return;
			}
		}

		public void ProjectBeforeAssignmentDelete2(MSProject.Assignment a, MSProject.EventInfo b)
		{
			if (m_ProjectBeforeAssignmentDelete2Delegate != null) {
				m_ProjectBeforeAssignmentDelete2Delegate.Invoke(a, b);
				return;
			}
		}

		/// <summary>
		/// This matches ProjectBeforeTaskChange except that the final by-ref bool becomes an
		/// EventInfo.
		/// </summary>
		public void ProjectBeforeTaskChange2(MSProject.Task a, MSProject.PjField b, object c, MSProject.EventInfo d)
		{
			if (m_ProjectBeforeTaskChange2Delegate != null) {
				m_ProjectBeforeTaskChange2Delegate.Invoke(a, b, c, d);
				return;
			}
		}

		public void ProjectBeforeResourceChange2(MSProject.Resource a, MSProject.PjField b, object c, MSProject.EventInfo d)
		{
			if (m_ProjectBeforeResourceChange2Delegate != null) {
				m_ProjectBeforeResourceChange2Delegate.Invoke(a, b, c, d);
				return;
			}
		}

		public void ProjectBeforeAssignmentChange2(MSProject.Assignment a, MSProject.PjAssignmentField b, object c, MSProject.EventInfo d)
		{
			if (m_ProjectBeforeAssignmentChange2Delegate != null) {
				m_ProjectBeforeAssignmentChange2Delegate.Invoke(a, b, c, d);
				return;
			}
		}

		public void ProjectBeforeTaskNew2(MSProject.Project a, MSProject.EventInfo b)
		{
			if (m_ProjectBeforeTaskNew2Delegate != null) {
				m_ProjectBeforeTaskNew2Delegate.Invoke(a, b);
				return;
			}
		}

		public void ProjectBeforeResourceNew2(MSProject.Project a, MSProject.EventInfo b)
		{
			if (m_ProjectBeforeResourceNew2Delegate != null) {
				m_ProjectBeforeResourceNew2Delegate.Invoke(a, b);
				return;
			}
		}

		public void ProjectBeforeAssignmentNew2(MSProject.Project a, MSProject.EventInfo b)
		{
			if (m_ProjectBeforeAssignmentNew2Delegate != null) {
				m_ProjectBeforeAssignmentNew2Delegate.Invoke(a, b);
				return;
			}
		}

		/// <summary>
		/// With no delegate assigned, this event is ignored like every other one in the class.
		/// </summary>
		public void ApplicationBeforeClose(MSProject.EventInfo a)
		{
			if (m_ApplicationBeforeCloseDelegate != null) {
				m_ApplicationBeforeCloseDelegate.Invoke(a);
				return;
			}
		}

		/// <summary>
		/// The constructor is internal, so only code in this assembly can create a sink. Callers
		/// then fill in the public delegate fields they need.
		/// </summary>
		internal _EProjectApp2_SinkHelper()
		{
			// The cookie starts at 0.
			m_dwCookie = 0;

			// The null assignments repeat the default values the fields would already have. Every
			// event starts with no handler until a field is assigned.
			m_NewProjectDelegate = null;

			m_ProjectBeforeTaskDeleteDelegate = null;

			m_ProjectBeforeResourceDeleteDelegate = null;

			m_ProjectBeforeAssignmentDeleteDelegate = null;

			m_ProjectBeforeTaskChangeDelegate = null;

			m_ProjectBeforeResourceChangeDelegate = null;

			m_ProjectBeforeAssignmentChangeDelegate = null;

			m_ProjectBeforeTaskNewDelegate = null;

			m_ProjectBeforeResourceNewDelegate = null;

			m_ProjectBeforeAssignmentNewDelegate = null;

			m_ProjectBeforeCloseDelegate = null;

			m_ProjectBeforePrintDelegate = null;

			m_ProjectBeforeSaveDelegate = null;

			m_ProjectCalculateDelegate = null;

			m_WindowGoalAreaChangeDelegate = null;

			m_WindowSelectionChangeDelegate = null;

			m_WindowBeforeViewChangeDelegate = null;

			m_WindowViewChangeDelegate = null;

			m_WindowActivateDelegate = null;

			m_WindowDeactivateDelegate = null;

			m_WindowSidepaneDisplayChangeDelegate = null;

			m_WindowSidepaneTaskChangeDelegate = null;

			m_WorkpaneDisplayChangeDelegate = null;

			m_LoadWebPageDelegate = null;

			m_ProjectAfterSaveDelegate = null;

			m_ProjectTaskNewDelegate = null;

			m_ProjectResourceNewDelegate = null;

			m_ProjectAssignmentNewDelegate = null;

			m_ProjectBeforeSaveBaselineDelegate = null;

			m_ProjectBeforeClearBaselineDelegate = null;

			m_ProjectBeforeClose2Delegate = null;

			m_ProjectBeforePrint2Delegate = null;

			m_ProjectBeforeSave2Delegate = null;

			m_ProjectBeforeTaskDelete2Delegate = null;

			m_ProjectBeforeResourceDelete2Delegate = null;

			m_ProjectBeforeAssignmentDelete2Delegate = null;

			m_ProjectBeforeTaskChange2Delegate = null;

			m_ProjectBeforeResourceChange2Delegate = null;

			m_ProjectBeforeAssignmentChange2Delegate = null;

			m_ProjectBeforeTaskNew2Delegate = null;

			m_ProjectBeforeResourceNew2Delegate = null;

			m_ProjectBeforeAssignmentNew2Delegate = null;

			m_ApplicationBeforeCloseDelegate = null;
		}
	}
}
