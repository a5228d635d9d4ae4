// A plain stand-in for GenOpt, the outside optimisation program that 035 TasGenOpt starts as
// "java -classpath genopt.jar genopt.GenOpt <ini file>"; written from what 035 writes and reads.
// It reads the ini file and the command, config and template files it names, then runs a plain
// step search from the initial point: one run folder and one simulation per point, the objective
// read from the simulation's output file, one row per run appended to OutputListingAll.txt.
package genopt;

import java.io.IOException;
import java.nio.charset.StandardCharsets;
import java.nio.file.Files;
import java.nio.file.Path;
import java.nio.file.Paths;
import java.nio.file.StandardOpenOption;
import java.util.ArrayList;
import java.util.Arrays;
import java.util.Comparator;
import java.util.Date;
import java.util.HashSet;
import java.util.List;
import java.util.Set;
import java.util.regex.Matcher;
import java.util.regex.Pattern;
import java.util.stream.Stream;

public class GenOpt {

    /** One entry of 035's file syntax: a block "Name { ... }" or a setting "Name = value;". */
    static class Entry {
        String name;
        String value;
        List<Entry> kids = new ArrayList<>();

        Entry find(String n) {
            for (Entry e : kids) if (e.name.equalsIgnoreCase(n)) return e;
            return null;
        }

        Entry need(String n) {
            Entry e = find(n);
            if (e == null) throw new IllegalArgumentException("no '" + n + "' in " + name);
            return e;
        }

        String text(String n) { return need(n).value; }

        double number(String n) { return Double.parseDouble(text(n)); }
    }

    /** Reads blocks and settings; a quoted value keeps what a backslash escapes. */
    static class Parser {
        final String s;
        int pos;

        Parser(String s) { this.s = s; }

        List<Entry> block() {
            List<Entry> list = new ArrayList<>();
            while (true) {
                while (pos < s.length() && (Character.isWhitespace(s.charAt(pos)) || s.charAt(pos) == ';')) pos++;
                if (pos >= s.length() || s.charAt(pos) == '}') { pos++; return list; }
                int start = pos;
                while (pos < s.length() && "{}=;".indexOf(s.charAt(pos)) < 0 && !Character.isWhitespace(s.charAt(pos))) pos++;
                Entry e = new Entry();
                e.name = s.substring(start, pos);
                while (pos < s.length() && Character.isWhitespace(s.charAt(pos))) pos++;
                if (pos >= s.length()) throw new IllegalArgumentException("'" + e.name + "' has no value");
                char c = s.charAt(pos++);
                if (c == '{') e.kids = block();
                else if (c == '=') e.value = value();
                else throw new IllegalArgumentException("'" + c + "' after '" + e.name + "'");
                list.add(e);
            }
        }

        String value() {
            while (pos < s.length() && Character.isWhitespace(s.charAt(pos))) pos++;
            StringBuilder b = new StringBuilder();
            if (pos < s.length() && s.charAt(pos) == '"') {
                pos++;
                while (pos < s.length() && s.charAt(pos) != '"') {
                    char c = s.charAt(pos++);
                    if (c == '\\' && pos < s.length()) c = s.charAt(pos++);
                    b.append(c);
                }
                pos++;
                while (pos < s.length() && s.charAt(pos) != ';') pos++;
            } else {
                while (pos < s.length() && s.charAt(pos) != ';') b.append(s.charAt(pos++));
            }
            pos++;
            return b.toString().trim();
        }
    }

    static Entry read(Path file) throws IOException {
        Entry root = new Entry();
        root.name = file.getFileName().toString();
        root.kids = new Parser(new String(Files.readAllBytes(file), StandardCharsets.UTF_8)).block();
        return root;
    }

    static String readText(Path file) throws IOException {
        return Files.exists(file) ? new String(Files.readAllBytes(file), StandardCharsets.UTF_8) : "";
    }

    /** The file that 035's output monitor reads, in the ini file's folder. */
    static final String OUTPUT_LISTING = "OutputListingAll.txt";

    Path dir, outputListing;
    String templateText, inputName, logName, outputName, errorMarker, command, objectiveName, delimiter;
    String[] names;
    double[] ini, min, max, step;
    int maxRuns, runs, sweep;
    final Set<String> tried = new HashSet<>();

    public static void main(String[] args) throws Exception {
        if (args.length < 1) {
            System.err.println("Usage: java -classpath genopt.jar genopt.GenOpt <ini file>");
            System.exit(1);
        }
        try {
            GenOpt opt = new GenOpt();
            opt.load(Paths.get(args[0]).toAbsolutePath());
            opt.search();
        } catch (IllegalArgumentException | IOException e) {
            System.err.println("GenOpt stand-in: " + e.getMessage());
            System.exit(1);
        }
    }

    void load(Path iniFile) throws IOException {
        dir = iniFile.getParent();
        Entry iniRoot = read(iniFile);
        Entry sim = iniRoot.need("Simulation");
        Entry files = sim.need("Files");
        templateText = readText(dir.resolve(files.need("Template").text("File1")));
        inputName = files.need("Input").text("File1");
        logName = files.need("Log").text("File1");
        outputName = files.need("Output").text("File1");
        Entry config = read(dir.resolve(files.need("Configuration").text("File1")));
        errorMarker = config.need("SimulationError").text("ErrorMessage");
        command = config.need("SimulationStart").text("Command");
        Entry objective = sim.need("ObjectiveFunctionLocation");
        objectiveName = objective.text("Name1");
        delimiter = objective.text("Delimiter1");

        Path commandFile = dir.resolve(iniRoot.need("Optimization").need("Files").need("Command").text("File1"));
        Entry commands = read(commandFile);
        List<Entry> parameters = commands.need("Vary").kids;
        int n = parameters.size();
        names = new String[n]; ini = new double[n]; min = new double[n]; max = new double[n]; step = new double[n];
        for (int i = 0; i < n; i++) {
            Entry p = parameters.get(i);
            names[i] = p.text("Name");
            ini[i] = p.number("Ini");
            min[i] = p.number("Min");
            max[i] = p.number("Max");
            step[i] = p.number("Step");
        }
        Entry settings = commands.find("OptimizationSettings");
        maxRuns = settings != null && settings.find("MaxIte") != null ? (int) settings.number("MaxIte") : Integer.MAX_VALUE;
        Entry algorithm = commands.find("Algorithm");
        String main = algorithm != null && algorithm.find("Main") != null ? algorithm.text("Main") : "(none)";

        List<String> header = new ArrayList<>(Arrays.asList(
                "Plain GenOpt stand-in (stubs/GenOpt): a step search from the initial point",
                "Started: " + new Date(),
                "Initialization file: " + iniFile,
                "Command file: " + commandFile,
                "Algorithm named in the command file: " + main + " (run as the plain step search)",
                "Simulation command: " + command,
                "Input file written in each run folder from " + files.need("Template").text("File1") + ": " + inputName,
                "Objective: " + objectiveName + ", the number after \"" + delimiter + "\" in " + outputName,
                "Error marker in " + logName + ": " + errorMarker,
                "Most simulations: " + maxRuns));
        while (header.size() < 19) header.add("");
        StringBuilder columns = new StringBuilder("Simulation\tMain iteration\tSub iteration\tStep\t" + objectiveName);
        for (String name : names) columns.append('\t').append(name);
        header.add(columns.toString());
        outputListing = dir.resolve(OUTPUT_LISTING);
        Files.write(outputListing, header, StandardCharsets.UTF_8);
    }

    double value(int[] point, int i) { return ini[i] + point[i] * step[i]; }

    /** From the initial point, each variable one step up and one down within its bounds; a better point is kept. */
    void search() throws IOException {
        int[] point = new int[names.length];
        Double best = run(point);
        boolean improved = true;
        while (improved && runs < maxRuns) {
            improved = false;
            sweep++;
            for (int i = 0; i < names.length && runs < maxRuns; i++) {
                if (step[i] == 0) continue;
                for (int d : new int[] {1, -1}) {
                    int[] next = point.clone();
                    next[i] += d;
                    double v = value(next, i);
                    if (v < min[i] - 1e-9 * step[i] || v > max[i] + 1e-9 * step[i] || tried.contains(Arrays.toString(next))) continue;
                    if (runs >= maxRuns) break;
                    Double result = run(next);
                    if (result != null && (best == null || result < best)) {
                        best = result;
                        point = next;
                        improved = true;
                        break;
                    }
                }
            }
        }
        StringBuilder end = new StringBuilder("Search ended after " + runs + " simulations");
        if (best != null) {
            end.append(": ").append(objectiveName).append(" = ").append(best);
            for (int i = 0; i < names.length; i++) end.append(", ").append(names[i]).append(" = ").append(value(point, i));
        }
        System.out.println(end);
    }

    /** One simulation in its own folder; gives the objective, or null when the run failed. */
    Double run(int[] point) throws IOException {
        tried.add(Arrays.toString(point));
        int number = ++runs;
        Path folder = dir.resolve("tmp-genopt-run-" + number);
        if (Files.exists(folder)) {
            try (Stream<Path> old = Files.walk(folder)) {
                for (Path p : (Iterable<Path>) old.sorted(Comparator.reverseOrder())::iterator) Files.delete(p);
            }
        }
        Files.createDirectories(folder);
        String input = templateText;
        StringBuilder values = new StringBuilder();
        for (int i = 0; i < names.length; i++) {
            input = input.replace("%" + names[i] + "%", Double.toString(value(point, i)));
            values.append('\t').append(value(point, i));
        }
        Files.write(folder.resolve(inputName), input.getBytes(StandardCharsets.UTF_8));

        List<String> words = commandWords(command);
        System.out.println("Simulation " + number + ":" + values.toString().replace('\t', ' ') + " -> " + String.join(" ", words));
        try {
            Process p = new ProcessBuilder(words).directory(folder.toFile()).inheritIO().start();
            int exit = p.waitFor();
            if (exit != 0) System.out.println("Simulation " + number + " exited with code " + exit);
        } catch (IOException | InterruptedException e) {
            System.err.println("Simulation " + number + " could not be started: " + e.getMessage());
            return null;
        }

        if (readText(folder.resolve(logName)).contains(errorMarker)) {
            System.err.println("Simulation " + number + ": " + logName + " holds \"" + errorMarker + "\"");
            return null;
        }
        String output = readText(folder.resolve(outputName));
        int at = output.lastIndexOf(delimiter);
        Matcher m = Pattern.compile("\\s*([-+]?(\\d+\\.?\\d*|\\.\\d+)([eE][-+]?\\d+)?)")
                .matcher(at < 0 ? "" : output.substring(at + delimiter.length()));
        if (!m.lookingAt()) {
            System.err.println("Simulation " + number + ": no number after \"" + delimiter + "\" in " + outputName);
            return null;
        }
        double result = Double.parseDouble(m.group(1));
        String row = number + "\t1\t1\t" + Math.max(sweep, 1) + "\t" + result + values
                + "\t" + objectiveName + " read from " + folder.getFileName() + "/" + outputName;
        Files.write(outputListing, Arrays.asList(row), StandardCharsets.UTF_8, StandardOpenOption.APPEND);
        return result;
    }

    /**
     * The program and arguments of the simulation command. "cmd /c" loses its outer quotes, and a
     * "start" line its switches and its quoted window title, as on Windows; an .exe elsewhere runs
     * through mono, and "start /WAIT" needs nothing more, as each run is waited for.
     */
    static List<String> commandWords(String line) {
        String s = line.trim();
        if (s.toLowerCase().startsWith("cmd ")) {
            s = s.substring(4).trim();
            if (s.toLowerCase().startsWith("/c")) s = s.substring(2).trim();
            if (s.length() > 1 && s.startsWith("\"") && s.endsWith("\"")) s = s.substring(1, s.length() - 1);
        }
        List<String> words = new ArrayList<>();
        List<Boolean> quoted = new ArrayList<>();
        int i = 0;
        while (i < s.length()) {
            while (i < s.length() && Character.isWhitespace(s.charAt(i))) i++;
            if (i >= s.length()) break;
            StringBuilder w = new StringBuilder();
            boolean q = false, inQuotes = false;
            while (i < s.length() && (inQuotes || !Character.isWhitespace(s.charAt(i)))) {
                char c = s.charAt(i++);
                if (c == '"') { inQuotes = !inQuotes; q = true; } else w.append(c);
            }
            words.add(w.toString());
            quoted.add(q);
        }
        if (!words.isEmpty() && words.get(0).equalsIgnoreCase("start")) {
            words.remove(0); quoted.remove(0);
            while (!words.isEmpty() && !quoted.get(0) && words.get(0).startsWith("/")) { words.remove(0); quoted.remove(0); }
            if (!words.isEmpty() && quoted.get(0)) { words.remove(0); quoted.remove(0); }
        }
        if (!words.isEmpty() && words.get(0).toLowerCase().endsWith(".exe")
                && !System.getProperty("os.name").toLowerCase().startsWith("windows")) {
            words.add(0, "mono");
        }
        return words;
    }
}
