/*
 * Exposes the EFileProcessingMethod chosen for processing: All, Index or Time.
 */
using SyraVik.Workshop.Enums;

namespace SyraVik.Workshop.FileDialogs
{
    public interface IFileProcessing
    {
        EFileProcessingMethod Method { get; }
    }
}
