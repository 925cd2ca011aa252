"""Lists the xunit tests (<Fact> methods) of a Visual Basic test folder as Namespace.Class.Method."""
import re, sys, pathlib
folder = pathlib.Path(sys.argv[1])
for f in sorted(folder.glob("*.vb")):
    cls = None
    fact = False
    for line in f.read_text(encoding="utf-8-sig").splitlines():
        m = re.match(r"\s*Public\s+(?:NotInheritable\s+)?Class\s+(\w+)", line)
        if m:
            cls = m.group(1)
        if re.match(r"\s*<Fact\b", line):
            fact = True
        m = re.match(r"\s*Public\s+(?:Async\s+)?(?:Sub|Function)\s+(\w+)", line)
        if m and fact:
            print(f"WinLucyTests.{cls}.{m.group(1)}")
            fact = False
