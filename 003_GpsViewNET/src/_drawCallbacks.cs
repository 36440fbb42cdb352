/*
 * Declares parameterless delegate types for draw-completion and periodic-update notifications.
 */
namespace GpsViewNET
{
	internal delegate void OnDrawCompleted();
	internal delegate void PeriodicUpdate();
}
