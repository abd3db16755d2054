/*
 * Serializable list of solution notes; a plain List, so it raises no binding notifications.
 */
using System;
using System.Collections.Generic;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class WallBracingSolutionNoteCollection : List<WallBracingSolutionNote>
    {
    }
}
