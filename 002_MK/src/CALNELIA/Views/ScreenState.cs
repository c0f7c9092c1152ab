namespace CALNELIA.Views
{
	/// <summary>
	/// Enum describes the screen transition state.
	/// </summary>
	public enum ScreenState
	{
		/// <summary>
		/// Screen lifecycle states; Loading and Ended come after Hidden, beyond the usual
		/// transition-on, active and transition-off cycle.
		/// </summary>
		TransitionOn,
		Active,
		TransitionOff,
		Hidden,
		Loading,
		Ended
	}
} // End of namespace CALNELIA.Views
