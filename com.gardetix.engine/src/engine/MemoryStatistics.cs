/*
 * Immutable snapshot of four memory counters: current and peak usage, plus current and total
 * allocation counts. An internal constructor sets the values once. ToString, Equals and
 * GetHashCode each work field by field, so two snapshots with equal counters are equal and hash
 * alike.
 */
using System.Text;

namespace com.gardetix.engine {

public sealed class MemoryStatistics {

  private readonly ulong currentMemoryUsage;
  private readonly ulong maximumMemoryUsage;
  private readonly ulong currentAllocationCount;
  private readonly ulong totalAllocationCount;
  
  public ulong CurrentMemoryUsage {
    get {
      return currentMemoryUsage;
    }
  }
  
  public ulong MaximumMemoryUsage {
    get {
      return maximumMemoryUsage;
    }
  }

  public ulong CurrentAllocationCount {
    get {
      return currentAllocationCount;
    }
  }

  public ulong TotalAllocationCount {
    get {
      return totalAllocationCount;
    }
  }
  
  public override string ToString() {
    StringBuilder sb = new StringBuilder();
    sb.Append( "MemoryStatistics(" );
    // Fields are printed in declaration order without names, for example
    // MemoryStatistics(1024,4096,3,10).
    sb.Append( currentMemoryUsage     );  sb.Append( ',' );
    sb.Append( maximumMemoryUsage     );  sb.Append( ',' );
    sb.Append( currentAllocationCount );  sb.Append( ',' );
    sb.Append( totalAllocationCount   );  sb.Append( ')' );
    return sb.ToString();
  }

  public sealed override bool Equals( object obj ) {
    // Checking the same reference first skips the field comparison.
    if ( obj == this ) {
      return true;
    }
    // The as cast yields null for a null argument or any other type, so both cases fall through to
    // false.
    MemoryStatistics o = obj as MemoryStatistics;
    if ( o != null ) {
      return
        currentMemoryUsage     == o.currentMemoryUsage     &&
        maximumMemoryUsage     == o.maximumMemoryUsage     &&
        currentAllocationCount == o.currentAllocationCount &&
        totalAllocationCount   == o.totalAllocationCount
      ;
    }
    return false;
  }

  public override int GetHashCode() {
    int result = 17;
    // The ulong-to-int cast keeps only the low 32 bits, and the multiply wraps in the default
    // unchecked context. Counters that differ only above bit 31 therefore hash alike, while Equals
    // still tells them apart.
    result = 37 * result + (int)currentMemoryUsage;
    result = 37 * result + (int)maximumMemoryUsage;
    result = 37 * result + (int)currentAllocationCount;
    result = 37 * result + (int)totalAllocationCount;
    return result;
  }

  internal MemoryStatistics( ulong currentMemoryUsage, ulong maximumMemoryUsage, ulong currentAllocationCount, ulong totalAllocationCount ) {
    this.currentMemoryUsage     = currentMemoryUsage;
    this.maximumMemoryUsage     = maximumMemoryUsage;
    this.currentAllocationCount = currentAllocationCount;
    this.totalAllocationCount   = totalAllocationCount;
  }

}

}
