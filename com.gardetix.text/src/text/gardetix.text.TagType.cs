/*
 * Kinds of tags, numbered consecutively from TEXT_LINE at 0.
 */
using com.gardetix.engine;
using com.gardetix.impl;


namespace com.gardetix.text
{
  public enum TagType
  {
    TEXT_LINE = 0x0,
    TEXT_BLOCK,
    CORRECTION_BLOCK,
    ERASURE,
    ERASED_TEXT,
    STRIKETHROUGH,
    DOUBLE_STRIKETHROUGH,
    CROSS_OUT,
    SCRATCH_OUT,
    INSERTED_TEXT,
    MISSING_PEN_LIFT,
    EMPHASIZED_CHARACTER,
    /// <summary>
    /// Implicitly 12, so inserting a member above it shifts this value.
    /// </summary>
    TEXT_COLUMN,
  }
}
